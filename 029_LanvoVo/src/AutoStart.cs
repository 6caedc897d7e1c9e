/*
 * Maps autostart configuration rows into objects. An AutoStart takes its name, evaluation, trigger
 * and scan item assignment strings from one row. It then pulls the WRITEBACK and SCANITEMSOURCETAG
 * rows of the same DataSet that share its AUTOSTARTSOURCE_Id, wrapping each in an
 * AutoStartWriteBack or an AutoStartScanItemSourceTag. Each child object copies two string
 * columns, and the collections keep the rows in the order Select returns them.
 */
using System;
using System.Data;

namespace LanvoVo;

[Serializable]
public class AutoStartCollection : RestrictedCollection<AutoStart>;

/// <summary>
/// This is an autostart object, read from configuration together with its write-backs
/// and scan item source tags.
/// </summary>
[Serializable]
public class AutoStart
{
    private AutoStartWriteBackCollection cWriteBacks = new();
    private AutoStartScanItemSourceTagCollection cSourceTags = new();

    public AutoStart(DataRow dr)
    {
        // Each of these columns must hold a string; a DBNull value makes the cast throw
        // InvalidCastException.
        Name = (string)dr["NAME"];
        EvaluationTag = (string)dr["EVALUATIONTAG"];
        EvaluationValue = (string)dr["EVALUATIONVALUE"];
        TriggerTag = (string)dr["TRIGGERTAG"];
        TriggerValue = (string)dr["TRIGGERVALUE"];
        ScanItemAssignment = (string)dr["SCANITEMASSIGNMENT"];

        // The filter is built by concatenating the id value, so an id of 3 gives
        // AUTOSTARTSOURCE_Id=3; a row with no matching children leaves both collections empty.
        DataRow[] drWriteBack = dr.Table.DataSet!.Tables["WRITEBACK"]!.Select("AUTOSTARTSOURCE_Id=" + dr["AUTOSTARTSOURCE_Id"]);
        DataRow[] drScanItemCrossRef = dr.Table.DataSet.Tables["SCANITEMSOURCETAG"]!.Select("AUTOSTARTSOURCE_Id=" + dr["AUTOSTARTSOURCE_Id"]);
        foreach (DataRow drWriteBackRow in drWriteBack)
            cWriteBacks.Add(new AutoStartWriteBack(drWriteBackRow));
        foreach (DataRow drSourceTagRow in drScanItemCrossRef)
            cSourceTags.Add(new AutoStartScanItemSourceTag(drSourceTagRow));
    }

    // ReSharper disable once ConvertToAutoProperty
    public AutoStartWriteBackCollection WriteBacks
    {
        get => cWriteBacks;
        set => cWriteBacks = value;
    }

    public AutoStartScanItemSourceTagCollection SourceTags
    {
        get => cSourceTags;
        set => cSourceTags = value;
    }

    public string Name { get; set; }

    public string EvaluationTag { get; set; }

    public string EvaluationValue { get; set; }

    public string TriggerValue { get; set; }

    public string TriggerTag { get; set; }

    public string ScanItemAssignment { get; set; }

    /// <summary>
    /// This is not read from the row, so it stays null until something assigns it.
    /// </summary>
    public string LastEvaluationValue { get; set; }
}

[Serializable]
public class AutoStartScanItemSourceTagCollection : RestrictedCollection<AutoStartScanItemSourceTag>;

[Serializable]
public class AutoStartScanItemSourceTag
{
    public AutoStartScanItemSourceTag(DataRow dr)
    {
        ScanItem = (string)dr["SCANITEM"];
        SourceTag = (string)dr["SOURCETAG"];
    }

    public string ScanItem { get; set; }

    public string SourceTag { get; set; }
}

[Serializable]
public class AutoStartWriteBackCollection : RestrictedCollection<AutoStartWriteBack>;

[Serializable]
public class AutoStartWriteBack
{
    public AutoStartWriteBack(DataRow dr)
    {
        WriteBackTag = (string)dr["WRITEBACKTAG"];
        WriteBackValue = (string)dr["WRITEBACKVALUE"];
    }

    public string WriteBackTag { get; set; }

    public string WriteBackValue { get; set; }
}
