' Lets a user pick one field of a recipe and send a single new value for it to the engine over
' HTTP, and optionally to each sister station as well. SetData must run first: it stores the
' recipe, its table, the lookup lists, the target host and port, the user and the sister list, and
' fills the field combo. ComboChanged turns the chosen combo text back into a field name in sField
' and sets bLookup to choose whether the value is typed in txtValue or picked from cboValue.
' UpdateClick reads that shared state, asks for revision comments when the recipe needs them, and
' sends the SETGLOBALPRESET requests.
Option Explicit On
Imports System.IO
Imports System.Timers
Imports System.Xml
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports LanvoVo
Imports AlveZa
Imports AlveZa.FenbeTro
Imports AlveZa.Extensions
Imports DorsaTia
Imports Microsoft.Win32

Public Class GlobalPreset

    Private myRecipeTable As Table
    Private myLookups As LookupListCollection
    Private myRecipe As Recipe
    Private myHost As String
    Private myPort As String
    ''' <summary>
    ''' Name of the field chosen in cboField; written only by ComboChanged and sent as RECIPEFIELD
    ''' in every request UpdateClick builds.
    ''' </summary>
    Private sField As String
    ''' <summary>
    ''' True when the chosen field has a lookup list, so the new value comes from the selected
    ''' LookupState in cboValue instead of the text in txtValue.
    ''' </summary>
    Private bLookup As Boolean = False
    Private sCurrentUser As String = "default"

    Private colSystems As NotifiableCollection(Of DataservSystem)
    Private sTheseComments As String = ""
    ''' <summary>
    ''' Must run before the user picks a field, since ComboChanged and UpdateClick depend on the
    ''' recipe, table and lookups stored here.
    ''' </summary>
    Sub SetData(ByVal rcpCurrent As Recipe, ByVal dtRecipe As Table, ByVal idlLookups As LookupListCollection, ByVal sHost As String, ByVal sPort As String, ByVal sUserName As String, ByVal colSisters As NotifiableCollection(Of DataservSystem), ByVal bApplySisters As Boolean)
        myRecipe = rcpCurrent
        myRecipeTable = dtRecipe
        myLookups = idlLookups
        sCurrentUser = sUserName
        colSystems = colSisters
        chkApplySister.IsChecked = bApplySisters
        ' With no sisters the checkbox is hidden and forced off, so UpdateClick skips the sister
        ' loop even if bApplySisters was True.
        If colSisters.Count = 0 Then
            chkApplySister.Visibility = Visibility.Hidden
            chkApplySister.IsChecked = False
        End If
        ' A blank host or port falls back to localhost and a fixed default port for the local
        ' request.
        myHost = If(sHost = "", "localhost", sHost)
        myPort = If(sPort = "", "19336", sPort)
        For Each fld As Field In dtRecipe.Fields
            ' The lookup field, the three revision fields and the identity column are kept out of
            ' the list, so they can't be preset here. Each entry reads 'Display - (Name)'; for
            ' example, a field with Display 'Speed' and Name 'SPD' shows as 'Speed - (SPD)', which
            ' ComboChanged rebuilds to match it back.
            If fld.Name <> myRecipe.LookupField AndAlso fld.Name <> "RevDate" AndAlso fld.Name <> "RevNum" AndAlso fld.Name <> "RevUser" AndAlso fld.Name <> dtRecipe.IdentityColumn Then
                cboField.Items.Add(fld.Display & " - (" & fld.Name & ")")
            End If
        Next
    End Sub

    Private Sub ComboChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles cboField.SelectionChanged
        Dim sDisplay As String = cboField.SelectedItem.ToString
        For Each fld As Field In myRecipeTable.Fields
            If fld.Name <> myRecipe.LookupField AndAlso (fld.Display & " - (" & fld.Name & ")") = sDisplay Then
                sField = fld.Name
                Exit For
            End If
        Next
        ' Lookup lists are keyed as TABLE::<source table>::FIELD::<field>; for example, table
        ' 'Recipes' and field 'SPD' give 'TABLE::Recipes::FIELD::SPD'. If a list exists, input
        ' switches to cboValue, cleared and refilled with that list's states; otherwise the
        ' free-text box is shown.
        If myLookups.LookupListFor("TABLE::" & myRecipe.SourceTable & "::FIELD::" & sField) IsNot Nothing Then
            bLookup = True
            txtValue.Visibility = Visibility.Hidden
            cboValue.Visibility = Visibility.Visible
            cboValue.Items.Clear()
            cboValue.DisplayMemberPath = "BaseText"
            cboValue.SelectedValuePath = "Value"
            For Each ls As AlveZa.LookupState In myLookups.LookupListFor("TABLE::" & myRecipe.SourceTable & "::FIELD::" & sField).LookupStates
                cboValue.Items.Add(ls)
            Next
        Else
            bLookup = False
            txtValue.Visibility = Visibility.Visible
            cboValue.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' The revision prompt runs before the value is validated, and an empty comment cancels the
    ''' whole apply with no request sent.
    ''' </summary>
    Private Sub UpdateClick(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles cmdApply.Click
        sTheseComments = ""
        Dim sRevDate As String = Now.ToString
        If myRecipe.RequiresRevisionLogs Then
            sTheseComments = New RecipeRevisionNotes().AskComments(sCurrentUser)
            If sTheseComments = "" Then Exit Sub
        End If
        ' Input must match the active control: non-empty text for free entry, or a selected item
        ' for a lookup field.
        If (Not bLookup AndAlso txtValue.Text <> "") OrElse (bLookup AndAlso cboValue.SelectedIndex > -1) Then

            Dim myData As New DataSet
            myData.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
            ' The value is URL-escaped; for a lookup field the LookupState's Value is sent, not
            ' its display text.
            Dim sUrl As String = "http://" & myHost & ":" & myPort & "/SETGLOBALPRESET?RECIPENAME=" & myRecipe.Name & "&RECIPEFIELD=" & sField & "&NEWVALUE=" & System.Uri.EscapeDataString(If(bLookup, CType(cboValue.SelectedItem, LookupState).Value.ToString, txtValue.Text)) & "&USER=" & sCurrentUser & "&REVDATE=" & Now.ToString
            ' The revision-log parameters go with this station's request and each sister's.
            Dim sRevisionParams As String = ""
            ' Built once, so the local request and every sister request carry the same revision
            ' user, date, name and comment. The revision number is sent literally as '++'.
            If myRecipe.RequiresRevisionLogs Then
                sRevisionParams &= "&RecipeRevisionUser=" & sCurrentUser
                sRevisionParams &= "&RecipeRevisionDate=" & sRevDate
                sRevisionParams &= "&RecipeRevisionRecipeName=" & myRecipe.Name
                sRevisionParams &= "&RecipeRevisionNumber=" & "++"
                sRevisionParams &= "&RecipeRevisionComment=" & System.Uri.EscapeDataString(sTheseComments)
            End If
            sUrl &= sRevisionParams
            ' The reply's first row holds the outcome. ResponseStatus 1 counts as success and
            ' hides both input controls; any other status shows ObjectData as the failure text.
            myData.ReadBeltadorEngineXML(sUrl)
            If myData.Tables(0).Rows(0).Item("ResponseStatus") = 1 Then
                cboValue.Visibility = Visibility.Hidden
                txtValue.Visibility = Visibility.Hidden
            Else
                MsgBox("Failed to update Recipes: '" & myData.Tables(0).Rows(0).Item("ObjectData") & "'")
            End If
            ' Sisters are updated whether or not the local update succeeded. Each one gets its own
            ' host, port and new DataSet, but the same recipe, field, value and revision
            ' parameters; a failure is reported and the loop moves on.
            If chkApplySister.IsChecked Then
                Dim mySisterData As DataSet
                For Each sis As DataservSystem In colSystems
                    Dim sSisterUrl As String = "http://" & sis.HostToRead & ":" & sis.ListenPort & "/SETGLOBALPRESET?RECIPENAME=" & myRecipe.Name & "&RECIPEFIELD=" & sField & "&NEWVALUE=" & System.Uri.EscapeDataString(If(bLookup, CType(cboValue.SelectedItem, LookupState).Value.ToString, txtValue.Text)) & "&USER=" & sCurrentUser & "&REVDATE=" & Now.ToString
                    sSisterUrl &= sRevisionParams
                    mySisterData = New DataSet
                    mySisterData.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
                    mySisterData.ReadBeltadorEngineXML(sSisterUrl)
                    If mySisterData.Tables(0).Rows(0).Item("ResponseStatus") <> 1 Then
                        MsgBox("Failed to update Recipes for sister station '" & sis.Display & "' : " & mySisterData.Tables(0).Rows(0).Item("ObjectData") & "'")
                    End If
                Next
            End If
        Else
            MsgBox("Please enter a valid value.", MsgBoxStyle.Information, "Non-Blank Entry Required")
        End If
    End Sub

End Class
