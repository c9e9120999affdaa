' Adds a public enumeration of nine named states to the partial FrmMain form, with no logic or
' data of its own.
Imports System.Linq.Expressions
Imports DevExpress.Data
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports RenroVo.Brivevik.Core
Imports RenroVo.Brivevik.Core.ApiInterface
Imports RenroVo.Brivevik.Core.CoreInterface
Imports RenroVo.Brivevik.Core.TraceEvent
Imports RenroVo.Brivevik.TagStructure
Imports RenroVo.Brivevik.TagStructure.Data
Imports Brivevik.Common
Imports Brivevik.Common.CustomControls
Imports RenleTro
Imports RenleTro.TimerExtensions
Imports System.Threading
Imports Westwind.Utilities.Utilities

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members take default Integer values in declaration order, from Startup as 0 to Fault as 8,
    ''' so reordering or inserting members shifts every later numeric value.
    ''' </summary>
    Public Enum SysState
        Startup
        Idle
        ScannerMode
        FlatFile
        NewPart
        SalesOrder
        EmptySalesOrder
        RFIDReaderFault
        Fault
    End Enum

End Class
