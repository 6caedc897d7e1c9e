' Round-trips a one-row graph options DataSet for the child table Pressures through
' ChildTableOptions in a fresh temp folder. Nothing is there to load at first. The saved set is
' then loaded back and checked.
Imports System.IO
Imports WelriVio
Imports Xunit

''' <summary>The output browser's per-child-table graph options, as ChildTableGraphSetup saves and the row details read them.</summary>
Public Class ChildTableTests

    <Fact>
    Public Sub GraphOptions_SavedForAChildTable_LoadBackTyped()
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "layouts" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Assert.Null(ChildTableOptions.LoadChildTableOptions("Pressures", sFolder))
        Dim ds As New DataSet("GraphOptionsDataset")
        Dim dt As DataTable = ds.Tables.Add("GraphOptions")
        ' Columns added without a type hold strings, so 300, 600 and 2 are stored as text here.
        For Each c As String In {"Height", "Width", "GraphLabel", "ScalePrecision"}
            dt.Columns.Add(c)
        Next
        dt.Rows.Add(300, 600, "Pressure by step", 2)

        ChildTableOptions.SaveChildTableOptions("Pressures", sFolder, ds)
        Dim dsLoaded As DataSet = ChildTableOptions.LoadChildTableOptions("Pressures", sFolder)

        ' Compared against the Integer 600, not the string, so this holds only if loading gives
        ' the column back as a number.
        Assert.Equal(600, dsLoaded.Tables("GraphOptions").Rows(0)("Width"))
        Assert.Equal("Pressure by step", dsLoaded.Tables("GraphOptions").Rows(0)("GraphLabel"))
        Directory.Delete(sFolder, True)
    End Sub

End Class
