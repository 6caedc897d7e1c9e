' Gives the application one shared place to get its dialog windows. A single FormHandler instance
' is created on the first getInstance call and keeps one field per form. Most properties build
' their form on first read and then return that same object every time after. The designer
' properties and the host/port request property instead dispose the previous form and build a new
' one on every read. Each property sets the form to open centred on its parent before returning
' it. Close disposes only the tag viewer.
Imports MeldeNor
Imports MeldeNor.ControlWizard
Public Class FormHandler

    ''' <summary>
    ''' Shared across the whole application; it stays Nothing until getInstance is first called and
    ''' then holds the only instance that getInstance hands out.
    ''' </summary>
    Private Shared _fhInstance As FormHandler = Nothing

    Private frmAddControl As frmAddDataControl = Nothing

    Private frmTagPicker As frmTagPicker = Nothing

    Private frmTagText As ParseTextSelector = Nothing

    Private frmTextTagPicker As frmTextTagPicker = Nothing

    Private frmLocalFilePrompt As frmLocalFilePrompt = Nothing

    Private frmHMISetting As frmHMISetting = Nothing

    Private frmStatus As frmStatus = Nothing

    Private frmStateDialog As frmStateDialog = Nothing

    Private frmGraphControlDialog As BeltadorGraphControlDesigner = Nothing

    Private frmTagViewer As frmTagViewer = Nothing

    Private frmPrompt As PromptForm = Nothing

    Private frmInputDesigner As InputMultistateDesigner = Nothing

    Private frmOutputDesigner As OutputMultistateButtonDesigner = Nothing

    Private frmHostPortRequest As RequestHostAndPortForm = Nothing

    Private frmStepPanelDesigner As StepPanelDesigner = Nothing

    Private frmCircuitPanelDesigner As CircuitPanelDesigner = Nothing

    Public Shared Function getInstance() As FormHandler
        ' The instance is built on the first call only; every later call returns that same object,
        ' so all callers share the cached forms held in its fields.
        If _fhInstance Is Nothing Then
            _fhInstance = New FormHandler
        End If
        Return _fhInstance
    End Function

    ''' <summary>
    ''' A new run-analytics window on every call.
    ''' </summary>
    Public Function GetNewRunAnalyticsForm() As frmRunAnalytics
        Return New frmRunAnalytics
    End Function

    Public ReadOnly Property AddControlForm As frmAddDataControl
        Get
            ' Built once and reused. Anything a caller sets on this form stays on the object and
            ' is still there the next time any caller reads the property.
            If frmAddControl Is Nothing Then
                frmAddControl = New frmAddDataControl
            End If
            ' This is set on every read, not only when the form is created. The form therefore
            ' always asks to open centred on its parent, even if a caller changed StartPosition
            ' after an earlier read.
            frmAddControl.StartPosition = FormStartPosition.CenterParent
            Return frmAddControl

        End Get
    End Property

    Public ReadOnly Property TagPickerForm As frmTagPicker
        Get
            If frmTagPicker Is Nothing Then
                frmTagPicker = New frmTagPicker
            End If
            frmTagPicker.StartPosition = FormStartPosition.CenterParent
            Return frmTagPicker
        End Get
    End Property

    Public ReadOnly Property ParseTextSelector As ParseTextSelector
        Get
            If frmTagText Is Nothing Then
                frmTagText = New ParseTextSelector
            End If
            frmTagText.StartPosition = FormStartPosition.CenterParent
            Return frmTagText
        End Get
    End Property

    Public ReadOnly Property TagViewerForm As frmTagViewer
        Get
            If frmTagViewer Is Nothing Then
                frmTagViewer = New frmTagViewer
            End If
            frmTagViewer.StartPosition = FormStartPosition.CenterParent
            Return frmTagViewer
        End Get
    End Property

    Public ReadOnly Property TextTagPickerForm As frmTextTagPicker
        Get
            If frmTextTagPicker Is Nothing Then
                frmTextTagPicker = New frmTextTagPicker
            End If
            frmTextTagPicker.StartPosition = FormStartPosition.CenterParent
            Return frmTextTagPicker
        End Get
    End Property

    Public ReadOnly Property LocalFilePrompt As frmLocalFilePrompt
        Get
            If frmLocalFilePrompt Is Nothing Then
                frmLocalFilePrompt = New frmLocalFilePrompt
            End If
            frmLocalFilePrompt.StartPosition = FormStartPosition.CenterParent
            Return frmLocalFilePrompt
        End Get
    End Property

    Public ReadOnly Property HMISetting As frmHMISetting
        Get
            If frmHMISetting Is Nothing Then
                frmHMISetting = New frmHMISetting
            End If
            frmHMISetting.StartPosition = FormStartPosition.CenterParent
            Return frmHMISetting
        End Get
    End Property

    Public ReadOnly Property SystemStatus As frmStatus
        Get
            If frmStatus Is Nothing Then
                frmStatus = New frmStatus
            End If
            frmStatus.StartPosition = FormStartPosition.CenterParent
            Return frmStatus
        End Get
    End Property

    Public ReadOnly Property StateDialog As frmStateDialog
        Get
            If frmStateDialog Is Nothing Then
                frmStateDialog = New frmStateDialog()
            End If
            frmStateDialog.StartPosition = FormStartPosition.CenterParent
            Return frmStateDialog
        End Get
    End Property

    Public ReadOnly Property GraphControlDesigner As BeltadorGraphControlDesigner
        Get
            If frmGraphControlDialog Is Nothing Then
                frmGraphControlDialog = New BeltadorGraphControlDesigner()
            End If
            frmGraphControlDialog.StartPosition = FormStartPosition.CenterParent
            Return frmGraphControlDialog
        End Get
    End Property

    ''' <summary>
    ''' Like the other cached forms, one PromptForm object serves every caller, so text or settings
    ''' left by an earlier caller are still on it until they are overwritten.
    ''' </summary>
    Public ReadOnly Property Prompt As PromptForm
        Get
            If frmPrompt Is Nothing Then
                frmPrompt = New PromptForm
            End If

            frmPrompt.StartPosition = FormStartPosition.CenterParent
            Return frmPrompt
        End Get
    End Property

    ''' <summary>
    ''' Unlike the cached properties above, each read returns a brand-new designer.
    ''' </summary>
    Public ReadOnly Property InputDesigner As InputMultistateDesigner
        Get
            ' The previous designer is disposed first. A reference a caller kept from an earlier
            ' read then points to a disposed form, so callers should read the property again
            ' rather than keep the form.
            If frmInputDesigner IsNot Nothing Then
                frmInputDesigner.Dispose()
            End If
            frmInputDesigner = New InputMultistateDesigner
            frmInputDesigner.StartPosition = FormStartPosition.CenterParent
            Return frmInputDesigner
        End Get
    End Property

    Public ReadOnly Property OutputDesigner As OutputMultistateButtonDesigner
        Get
            ' The same dispose-then-recreate pattern as InputDesigner: only the most recently
            ' returned output designer is still usable.
            If frmOutputDesigner IsNot Nothing Then
                frmOutputDesigner.Dispose()
            End If
            frmOutputDesigner = New OutputMultistateButtonDesigner
            frmOutputDesigner.StartPosition = FormStartPosition.CenterParent
            Return frmOutputDesigner
        End Get
    End Property

    Public ReadOnly Property HostPortRequestForm As RequestHostAndPortForm
        Get
            ' Each read disposes the last request form and returns a new one, so every request
            ' starts from a freshly built form rather than one reused from an earlier request.
            If frmHostPortRequest IsNot Nothing Then
                frmHostPortRequest.Dispose()
            End If

            frmHostPortRequest = New RequestHostAndPortForm
            frmHostPortRequest.StartPosition = FormStartPosition.CenterParent
            Return frmHostPortRequest
        End Get
    End Property

    Public ReadOnly Property StepPanelDesigner As StepPanelDesigner
        Get
            ' Each read disposes the old step panel designer and builds a new one, so two reads in
            ' a row never return the same object.
            If frmStepPanelDesigner IsNot Nothing Then
                frmStepPanelDesigner.Dispose()
            End If
            frmStepPanelDesigner = New StepPanelDesigner
            frmStepPanelDesigner.StartPosition = FormStartPosition.CenterParent
            Return frmStepPanelDesigner
        End Get
    End Property

    Public ReadOnly Property CircuitPanelDesigner As CircuitPanelDesigner
        Get
            ' Each read disposes the old circuit panel designer and builds a new one, so only the
            ' last form returned is valid.
            If frmCircuitPanelDesigner IsNot Nothing Then
                frmCircuitPanelDesigner.Dispose()
            End If
            frmCircuitPanelDesigner = New CircuitPanelDesigner
            frmCircuitPanelDesigner.StartPosition = FormStartPosition.CenterParent
            Return frmCircuitPanelDesigner
        End Get
    End Property


    ''' <summary>
    ''' Because the constructor is protected, code outside this class and its subclasses cannot
    ''' create a FormHandler and must go through getInstance.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Disposes only the tag viewer. The other cached forms and the recreated designers are left as
    ''' they are, and the field still refers to the viewer after it has been disposed.
    ''' </summary>
    Public Sub Close()
        ' Any exception thrown while disposing the tag viewer is caught and ignored, so Close
        ' never throws to its caller.
        Try
            ' Returns without doing anything if TagViewerForm has never been read and the viewer
            ' was never created.
            If frmTagViewer Is Nothing Then Exit Sub

            frmTagViewer.Dispose()
        Catch ex As Exception

        End Try

    End Sub


End Class
