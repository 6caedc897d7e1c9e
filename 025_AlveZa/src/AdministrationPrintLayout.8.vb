Imports System.ComponentModel
Imports System.Data.SqlClient
Imports BeltadorTag
Imports SeldaVex
Imports TorveTro
Imports CytaLio
Imports IxvoNix
Imports System.Timers

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim dsPrintMapping As DataSet

    ''' <summary>
    ''' The custom delegate fixes the handler signature to a single DataSet argument, not the usual
    ''' sender and EventArgs pair. Subscribers must match it exactly.
    ''' </summary>
    Public Delegate Sub PrintLayout_Dataset_AcceptedEventHandler(ds As DataSet)

End Class
