' Result codes, serialized under the XML type name ErrorCode. Success is zero, the others run from
' 1 to 16, and Unknown stands apart at 255.
Imports System.ServiceModel
Imports System.Xml.Serialization

<Serializable,
XmlType(TypeName:="ErrorCode")>
Public Enum ErrorCode
    Success = 0
    NotAuthorized = 1
    InvalidActivationKey = 2
    InvalidStationNumber = 3
    DatabaseError = 4
    NotFound = 5
    ItemDoesNotExist = 6
    RecordExists = 7
    LoadAlreadyOpened = 8
    MultipleLocationsRecords = 9
    LoadAlreadyCompleted = 10
    LoadDoesNotExist = 11
    SerialNumberNotInShipment = 12
    ServerFault = 13
    NoResponse = 14
    BaseNotAuthorized = 15
    Uninitialized = 16
    Unknown = 255
End Enum
