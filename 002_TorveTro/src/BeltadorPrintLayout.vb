''' <summary>
''' A label layout read from one LAYOUT row and its TEXT, BARCODE, IMAGE, SHAPE and VARIABLE child
''' rows (joined on LAYOUT_Id). Everything is copied out of the rows, so a layout can be cloned and
''' serialized with the printed item.
''' </summary>
<Serializable>
Public Class BeltadorPrintLayout
    Private sName As String
    Private dWidth As Decimal
    Private dHeight As Decimal
    Private iDPI As Integer
    Private clrBack As Color
    Private lItems As New List(Of BeltadorPrintItem)
    Private vVariables As New BeltadorPrintVariableCollection

    Public Sub New(ByVal drLayout As DataRow)
        sName = CStr(drLayout("name"))
        dWidth = CDec(drLayout("width"))
        dHeight = CDec(drLayout("height"))
        iDPI = CInt(drLayout("dpi"))
        clrBack = Color.FromArgb(CInt(drLayout("backcolor")))

        Dim ds As DataSet = drLayout.Table.DataSet
        Dim sFilter As String = "LAYOUT_Id=" & drLayout("LAYOUT_Id").ToString

        ' Items are drawn in this order, as the layout designer stacks them: images, barcodes,
        ' shapes, then texts on top.
        For Each sTable As String In New String() {"IMAGE", "BARCODE", "SHAPE", "TEXT"}
            If Not ds.Tables.Contains(sTable) Then Continue For
            For Each dr As DataRow In ds.Tables(sTable).Select(sFilter)
                Select Case sTable
                    Case "IMAGE"
                        lItems.Add(New PrintItem_Image(dr))
                    Case "BARCODE"
                        lItems.Add(New PrintItem_Barcode(dr))
                    Case "SHAPE"
                        lItems.Add(New PrintItem_Shape(dr))
                    Case "TEXT"
                        lItems.Add(New PrintItem_Text(dr))
                End Select
            Next
        Next

        If ds.Tables.Contains("VARIABLE") Then
            For Each dr As DataRow In ds.Tables("VARIABLE").Select(sFilter)
                vVariables.Add(New BeltadorPrintVariable(CStr(dr("name")), CStr(dr("sampletext"))))
            Next
        End If
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return sName
        End Get
    End Property

    Public ReadOnly Property DPI As Integer
        Get
            Return iDPI
        End Get
    End Property

    Public ReadOnly Property Items As List(Of BeltadorPrintItem)
        Get
            Return lItems
        End Get
    End Property

    Public ReadOnly Property Variables As BeltadorPrintVariableCollection
        Get
            Return vVariables
        End Get
    End Property

    ''' <summary>
    ''' Draws the label at its DPI: width and height are in inches, so a 3 x 2 inch layout at 300
    ''' DPI gives a 900 x 600 bitmap. Each item is drawn at its pixel position with the variables'
    ''' current values in place of their %%name%% markers.
    ''' </summary>
    Public Function Render() As Bitmap
        Dim bmp As New Bitmap(CInt(Math.Ceiling(dWidth * iDPI)), CInt(Math.Ceiling(dHeight * iDPI)))
        bmp.SetResolution(iDPI, iDPI)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(clrBack)
            For Each item As BeltadorPrintItem In lItems
                Dim bmpItem As Bitmap = item.RenderBitmap(vVariables)
                ' Drawn pixel for pixel, whatever resolution the item's bitmap carries.
                g.DrawImage(bmpItem, item.X, item.Y, bmpItem.Width, bmpItem.Height)
            Next
        End Using
        Return bmp
    End Function
End Class

<Serializable>
Public Class BeltadorPrintVariable
    Public Sub New(ByVal sName As String, ByVal sSampleText As String)
        Name = sName
        SampleText = sSampleText
        Value = ""
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property SampleText As String
    Public Property Value As String
End Class

''' <summary>
''' The layout's variables, also found by name; an unknown name gives Nothing.
''' </summary>
<Serializable>
Public Class BeltadorPrintVariableCollection
    Inherits List(Of BeltadorPrintVariable)

    Default Public Overloads ReadOnly Property Item(ByVal sName As String) As BeltadorPrintVariable
        Get
            Return Me.Find(Function(v) v.Name = sName)
        End Get
    End Property

    ''' <summary>Gives every variable its sample text, for previews.</summary>
    Public Sub ApplySampleText()
        For Each v As BeltadorPrintVariable In Me
            v.Value = v.SampleText
        Next
    End Sub

    ''' <summary>Replaces each %%name%% marker in the text with that variable's value.</summary>
    Public Function Resolve(ByVal sText As String) As String
        If sText Is Nothing Then Return ""
        For Each v As BeltadorPrintVariable In Me
            sText = sText.Replace("%%" & v.Name & "%%", v.Value)
        Next
        Return sText
    End Function
End Class
