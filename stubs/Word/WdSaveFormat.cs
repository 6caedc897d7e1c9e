// A stand-in for Word's interop assembly (Office COM, not here): the save formats 025_AlveZa's
// AdministrationFileTemplate names, with Word's numbers for them (the row's WordOutputFormat).
namespace Microsoft.Office.Interop.Word
{
    public enum WdSaveFormat
    {
        wdFormatDocument = 0,
        wdFormatPDF = 17
    }
}
