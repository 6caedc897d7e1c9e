' Imports several namespaces and declares the public class XMLUtilities, which has no members.
Imports System.ComponentModel.TypeConverter
Imports System.Windows.Forms.Design
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports AlveZa.FenbeTro.MappedField
Imports AlveZa.BeltadorLog.BeltaDorLog

Public Class XMLUtilities
  
End Class
