''' <summary>
''' The rule language (RegularExpression) over aliases, literals, the mail settings and a data source.
''' </summary>
Public Class RuleLanguageTests

    ''' <summary>A data source whose every read gives the value 3 and a new hash, as if its data changed between reads.</summary>
    Private Class ChangingSource
        Inherits DataSource
        ''' <summary>
        ''' Counts GetValue calls, and each read returns that count as its hash, so no two reads
        ''' agree.
        ''' </summary>
        Private reads As Integer = 0
        Public Overrides ReadOnly Property Connected As Boolean = True
        Public Overrides Property Enabled As Boolean = True
        Public Overrides Function GetValue(str As String) As ValidationStruct
            reads += 1
            Return New ValidationStruct With {.value = 3, .hash = CStr(reads)}
        End Function
        Public Overrides Function GetHash() As String
            Return CStr(reads)
        End Function
        Public Overrides Function GetAllValues() As Dictionary(Of String, Object)
            Return New Dictionary(Of String, Object)
        End Function
        Public Overrides Sub Load(dr As DataRow)
        End Sub
        Public Overrides Function Save() As DataTable
            Return Nothing
        End Function
        Public Overrides Function DataTableStructure() As DataTable
            Return Nothing
        End Function
        Public Overrides Sub Close()
        End Sub
        Public Overrides Sub Restart()
        End Sub
    End Class

    <Fact>
    Public Sub Parse_EvaluatesFunctionsOperatorsAliasesAndInserts()
        ' DataSourceManager is not reset here, so the alias and the Press source stay registered
        ' on the shared instance.
        Dim manager As DataSourceManager = DataSourceManager.getInstance()
        manager.AddAlias("Speed", "LITERAL::12")
        manager.DataSources.Add(New ChangingSource With {.Name = "Press"})
        BeltadorMailManager.Reset()
        BeltadorMailManager.getInstance().DefaultCompany = "Acme"

        Dim re As New RegularExpression
        ' ADD(2,3) is 5 and 5 > 4, so IIF picks yes, which comes back upper-cased as YES.
        Assert.Equal("YES", re.Parse("IIF(ADD(2,3)>4,LITERAL::yes,LITERAL::no)"))
        ' LEFT(abc,2) gives ab, and CONCAT appends d, giving ABD.
        Assert.Equal("ABD", re.Parse("CONCAT(LEFT(LITERAL::abc,2),LITERAL::d)"))
        ' Speed resolves through its alias to 12: 12 >= 12 is true, and NOT(12 <> 12) is true.
        Assert.Equal(True, re.Parse("AND(Speed>=12,NOT(Speed<>12))"))
        Assert.Equal(False, re.Parse("Speed=LITERAL::fast"))
        Assert.Equal("Speed 12 at Acme", re.ParseInserts("Speed %%Speed%% at %%GLOBALINFO::COMPANYNAME%%"))
        Assert.True(re.ValidateRun())

        ' Both DS:: and DATASOURCE:: name the Press source. Its reads return 3 with a changing
        ' hash, after which ValidateRun reports false.
        Assert.Equal(True, re.Parse("OR(DS::Press::VALUENAME::x=3,DATASOURCE::Press::VALUENAME::x=4)"))
        Assert.False(re.ValidateRun())
    End Sub

    <Fact>
    Public Sub Parse_ComparesCallsAndNumbersAndKeepsAnUnclosedMarker()
        DataSourceManager.getInstance().DataSources.Add(New ChangingSource With {.Name = "Oven"})
        Dim re As New RegularExpression
        Assert.Equal(True, re.Parse("ADD(1,2)=ADD(2,1)"))
        ' By value 2 < 12, whereas as text "2" would sort after "12".
        Assert.Equal(True, re.Parse("2<12"))
        ' The lower-case datasource:: prefix is accepted as well.
        Assert.Equal(True, re.Parse("datasource::Oven::VALUENAME::x=3"))
        ' A %% with no closing %% is left in the output as written.
        Assert.Equal("Batch %%Speed", re.ParseInserts("Batch %%Speed"))
    End Sub
End Class
