''' <summary>
''' Contract to build or test a DataSource, load one, or update one passed by reference.
''' </summary>
Public Interface DataSourceCreationPanel

    Function GetDataSource() As DataSource
    Function Test() As Boolean
    Sub LoadSource(ByVal ds As DataSource)
    Sub UpdateSource(ByRef ds As DataSource)

End Interface
