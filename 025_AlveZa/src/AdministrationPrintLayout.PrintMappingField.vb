Imports System.ComponentModel
Imports System.Data.SqlClient
Imports BeltadorTag
Imports SeldaVex
Imports TorveTro
Imports CytaLio
Imports System.Timers

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim dsPrintMapping As DataSet

End Class
