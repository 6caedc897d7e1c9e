' Holds the print-layout form's shared fields, its constructor, and Dispose, which releases the
' designer's component container before the base form cleans up.
Imports AlveZa.FenbeTro
Imports BeltadorGlobal
Imports TorveTro
Imports System.Drawing.Printing
Imports System.Threading
Imports Zen.Barcode
Imports System.ComponentModel

Partial Public Class AdministrationPrintLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private txtInsertVariable As TextBox = Nothing
    Private lvEditing As ListView = Nothing

    Private bFormChanging As Boolean = True
    Private iCapturedControls As Integer = 0
    ''' <summary>
    ''' Field initializers run before the constructor body, so this records the form's size before
    ''' InitializeComponent applies the designer size.
    ''' </summary>
    Private myOriginalSize As Size = Me.Size
    Private bEditingLayout As Boolean = False
    Private myBarcodeFactory As New BeltadorBarcodeFactory()
    Private DPI As Integer = 96

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
