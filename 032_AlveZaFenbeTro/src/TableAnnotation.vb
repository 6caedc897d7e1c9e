' Holds the settings that tie a source table to an annotation table: which tables and fields to
' use for lookup, sorting and display, plus a prebuilt semicolon list of the source columns to
' show. Values come either from explicit constructor arguments or from a DataRow whose columns are
' matched by name. Both paths build the display list the same way. After construction, every
' setting except that display list can still be changed through its property.
Imports System.ComponentModel
Imports System.ComponentModel.TypeConverter
Imports System.Windows.Forms.Design
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports AlveZa.FenbeTro.MappedField
Imports AlveZa.BeltadorLog.BeltaDorLog
Imports AlveZa.BeltadorLookup

<Serializable()> _
Public Class TableAnnotation

#Region "Members"
    ''' <summary>
    ''' The default name carries a fresh GUID, so an instance built by the protected constructor, or
    ''' from a row without a Name column, still gets a distinct name of the form "Annotation-" plus
    ''' the GUID text.
    ''' </summary>
    Dim sName As String = String.Format("Annotation-{0}", Guid.NewGuid.ToString())
    Dim sDisplay As String = ""
    Dim sSourceTable As String = ""
    Dim sSourceLookupField As String = ""
    Dim sSourceSortField As String = ""

    Dim sAnnotationTable As String = ""
    Dim sAnnotationField As String = ""
    Dim sAnnotationLookupField As String = ""
    Dim sAnnotationSortField As String = ""
    Dim sAnnotationSourceTableField As String = ""
    Dim sAnnotationNameField As String = ""
    ''' <summary>
    ''' Semicolon-separated source columns, built only in the constructors; later changes to Display
    ''' or SourceLookupField through their setters do not reach it.
    ''' </summary>
    Dim sSourceDisplayColumns As String = ""

#End Region

#Region "Construction"
    ''' <summary>
    ''' Leaves every field at its default, including the generated name.
    ''' </summary>
    Protected Sub New() ' For Internal Use
    End Sub
    ''' <summary>
    ''' AnnotationSortField, AnnotationSourceTableField and AnnotationNameField are not taken here
    ''' and stay empty until set through their properties. SourceDisplayColumns must not be Nothing,
    ''' since ToArray and Contains are called on it directly.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Display As String, ByVal SourceTable As String, ByVal SourceLookupField As String,
                   ByVal SourceSortField As String, SourceDisplayColumns As List(Of String), ByVal AnnotationTable As String,
                   ByVal AnnotationField As String, ByVal AnnotationLookupField As String)
        sName = Name
        sDisplay = Display
        sSourceTable = SourceTable
        sSourceLookupField = SourceLookupField
        sAnnotationTable = AnnotationTable
        sAnnotationField = AnnotationField
        sAnnotationLookupField = AnnotationLookupField
        sSourceSortField = SourceSortField
        Dim asColumns As List(Of String) = SourceDisplayColumns
        Dim sb As New System.Text.StringBuilder(String.Join(";", asColumns.ToArray()))
        ' Display and then SourceLookupField are appended when missing, so both are always among
        ' the shown columns. Example: columns {"Code","Qty"}, Display "Desc", SourceLookupField
        ' "Code" gives "Code;Qty;Desc". List.Contains compares case-sensitively, so "code" and
        ' "Code" count as different columns.
        If Not asColumns.Contains(Display) Then
            sb.Append(";")
            sb.Append(Display)
        End If
        If Not asColumns.Contains(SourceLookupField) Then
            sb.Append(";")
            sb.Append(SourceLookupField)
        End If
        sSourceDisplayColumns = sb.ToString()

    End Sub
    ''' <summary>
    ''' Each setting is read from the column of the same name, and a row holding only some of those
    ''' columns leaves the rest at their defaults. Row values are converted from Object to String
    ''' implicitly.
    ''' </summary>
    Public Sub New(ByVal AnnotationRow As DataRow)
        'name, annotation field, display, source table, source lookup
        If AnnotationRow.Table.Columns.Contains("Name") Then sName = AnnotationRow("Name")
        If AnnotationRow.Table.Columns.Contains("Display") Then sDisplay = AnnotationRow("Display")
        If AnnotationRow.Table.Columns.Contains("SourceTable") Then sSourceTable = AnnotationRow("SourceTable")
        If AnnotationRow.Table.Columns.Contains("SourceLookupField") Then sSourceLookupField = AnnotationRow("SourceLookupField")
        If AnnotationRow.Table.Columns.Contains("SourceSortField") Then sSourceSortField = AnnotationRow("SourceSortField")
        If AnnotationRow.Table.Columns.Contains("AnnotationTable") Then sAnnotationTable = AnnotationRow("AnnotationTable")
        If AnnotationRow.Table.Columns.Contains("AnnotationField") Then sAnnotationField = AnnotationRow("AnnotationField")
        If AnnotationRow.Table.Columns.Contains("AnnotationLookupField") Then sAnnotationLookupField = AnnotationRow("AnnotationLookupField")
        If AnnotationRow.Table.Columns.Contains("AnnotationSortField") Then sAnnotationSortField = AnnotationRow("AnnotationSortField")
        If AnnotationRow.Table.Columns.Contains("AnnotationSourceTableField") Then sAnnotationSourceTableField = AnnotationRow("AnnotationSourceTableField")
        If AnnotationRow.Table.Columns.Contains("AnnotationNameField") Then sAnnotationNameField = AnnotationRow("AnnotationNameField")
        Dim asDisplayColumns As New List(Of String)
        If AnnotationRow.Table.Columns.Contains("SourceDisplayColumns") _
           AndAlso Not IsDBNull(AnnotationRow("SourceDisplayColumns")) _
           AndAlso Not String.IsNullOrEmpty(AnnotationRow("SourceDisplayColumns")) Then
            ' Empty pieces are dropped, so "A;;B;" yields just A and B.
            Dim asColumns() As String = AnnotationRow("SourceDisplayColumns").ToString().Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            asDisplayColumns.AddRange(asColumns)
        End If
        Dim sb As New System.Text.StringBuilder(String.Join(";", asDisplayColumns.ToArray()))
        ' Display and SourceLookupField here are this object's properties, already filled from the
        ' row above, so these checks must stay after those assignments. A row lacking either
        ' column appends that property's empty default as an extra entry.
        If Not asDisplayColumns.Contains(Display) Then
            sb.Append(";")
            sb.Append(Display)
        End If
        If Not asDisplayColumns.Contains(SourceLookupField) Then
            sb.Append(";")
            sb.Append(SourceLookupField)
        End If
        sSourceDisplayColumns = sb.ToString()
    End Sub

#End Region

#Region "Properties"
    Public Property Name As String
        Get
            Return sName
        End Get
        Set(value As String)
            sName = value
        End Set
    End Property

    Public Property Display As String
        Get
            Return sDisplay
        End Get
        Set(value As String)
            sDisplay = value
        End Set
    End Property

    Public Property SourceTable As String
        Get
            Return sSourceTable
        End Get
        Set(value As String)
            sSourceTable = value
        End Set
    End Property

    Public Property SourceLookupField As String
        Get
            Return sSourceLookupField
        End Get
        Set(value As String)
            sSourceLookupField = value
        End Set
    End Property

    Public Property AnnotationTable As String
        Get
            Return sAnnotationTable
        End Get
        Set(value As String)
            sAnnotationTable = value
        End Set
    End Property

    Public Property AnnotationField As String
        Get
            Return sAnnotationField
        End Get
        Set(value As String)
            sAnnotationField = value
        End Set
    End Property


    Public Property AnnotationLookupField As String
        Get
            Return sAnnotationLookupField
        End Get
        Set(value As String)
            sAnnotationLookupField = value
        End Set
    End Property

    Public Property AnnotationSortField As String
        Get
            Return sAnnotationSortField
        End Get
        Set(value As String)
            sAnnotationSortField = value
        End Set
    End Property

    Public Property AnnotationSourceTablefield As String
        Get
            Return sAnnotationSourceTableField
        End Get
        Set(value As String)
            sAnnotationSourceTableField = value
        End Set
    End Property

    Public Property AnnotationNameField As String
        Get
            Return sAnnotationNameField
        End Get
        Set(value As String)
            sAnnotationNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only because the constructors are the only place this list is built.
    ''' </summary>
    Public ReadOnly Property DisplayColumns As String
        Get
            Return sSourceDisplayColumns
        End Get
    End Property

    Public Property SourceSortField As String
        Get
            Return sSourceSortField
        End Get
        Set(value As String)
            sSourceSortField = value
        End Set
    End Property


#End Region
End Class
