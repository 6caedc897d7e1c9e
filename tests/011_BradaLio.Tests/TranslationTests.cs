/*
 * Checks the translation helpers against files in TestData, writing only to fresh temp folders.
 * GenerateTranslationCSV collects texts from screen, service, lookup, table and XAML files into a
 * CSV with Original, EN and ES columns. Populate_BeltadorEngine adds a CurrentLanguage item to a
 * copy of Environment.xml.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using BradaLio;
using Xunit;

public class TranslationTests
{
    static string Data(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData", name);

    static string NewTempDir()
    {
        string dir = Path.Combine(Path.GetTempPath(), "BradaLio.Tests." + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        return dir;
    }

    [Fact]
    public void GenerateTranslationCSV_GathersStripsDeduplicatesAndSorts()
    {
        // The out subfolder is not created here, so the call must create it.
        string result = Path.Combine(NewTempDir(), "out", "translation.csv");

        Functions.GenerateTranslationCSV(Data("Screens.xml"), Data("Services.xml"), Data("IDLookups.xml"), Data("Tables.xml"),
            new List<string> { Data("Recipe.xaml") }, result);

        // Texts appear once each, sorted, with empty EN and ES cells.
        Assert.Equal(new[] { "Original,EN,ES", "Clamp Pressure,,", "Fail,,", "Home Axis,,", "Pass,,", "Serial Number,,", "Speed,," },
            File.ReadAllLines(result));
    }

    [Fact]
    public void GenerateTranslationCSV_WritesABareFileNameToTheWorkingDirectory()
    {
        string dir = NewTempDir();
        string before = Environment.CurrentDirectory;
        // A bare file name resolves against the current directory, which finally restores even if
        // the call throws.
        Environment.CurrentDirectory = dir;
        try
        {
            Functions.GenerateTranslationCSV(Data("Screens.xml"), resultpath: "translation.csv");
        }
        finally
        {
            Environment.CurrentDirectory = before;
        }

        Assert.Equal("Original,EN,ES", File.ReadAllLines(Path.Combine(dir, "translation.csv"))[0]);
    }

    [Fact]
    public void Populate_BeltadorEngine_AddsCurrentLanguageOnce()
    {
        string dir = NewTempDir();
        File.Copy(Data("Environment.xml"), Path.Combine(dir, "Environment.xml"));

        TranslationInitializer.Populate_BeltadorEngine(dir);
        // A second call must add no duplicate, so the file ends with two items.
        TranslationInitializer.Populate_BeltadorEngine(dir);

        DataSet ds = new DataSet();
        ds.ReadXml(Path.Combine(dir, "Environment.xml"));
        DataRow[] rows = ds.Tables["ENVIRONMENTITEM"].Select("Name = 'CurrentLanguage'");
        Assert.Single(rows);
        Assert.Equal(2, ds.Tables["ENVIRONMENTITEM"].Rows.Count);
        Assert.Equal("Language", rows[0]["Location"]);
        // DataType holds a type name resolved at run time, and Value holds that enum's number,
        // which must name EN.
        Type languages = Type.GetType((string)rows[0]["DataType"]);
        Assert.Equal("EN", Enum.ToObject(languages, int.Parse((string)rows[0]["Value"])).ToString());
    }
}
