<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class AdministrationCircuit
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Declare OBjects

    'Declare Private Variables

    'Output Mappings  

    'Print Link

    'File Transfer Templates
    Private dsFileTemplate As DataSet

    'Universal Tag Picker


    'Let us know where this window was called from.

    'Prevents Circuit List from firing while the form is loading

    ''' <summary>
    ''' Without an As clause this field is Object, so every member access on it is late-bound and
    ''' compiles only with Option Strict Off.
    ''' </summary>
    Dim outputData

#Region "User Defined Events"

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is only created when the designer adds a component that needs it, so it
            ' may be Nothing. It is skipped when disposing is False, because on the finalizer path
            ' other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base Form still releases its window handle even if disposing
            ' a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
