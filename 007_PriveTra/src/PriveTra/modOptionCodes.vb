' Decides which option codes a scanned unit carries and rewrites recipe values to match.
' CheckOptionCodes reads the "OptionCodes" customization and picks one source to fill a list of
' active codes: the request's bypass list, a per-serial XML directory, a SQL temp table with a
' module-level cache, a SQL stored procedure, or an Oracle query. It then hands that list to
' UpdateRecipeWithOptionCodeEffects, which finds the model in Config\OptionCodes.xml and applies
' base, adjustment and override effects in that order. For the Directory provider, BeginImport
' starts a five-minute timer that turns .prp files into the per-serial XML files the directory
' reader later loads. Status values are 1 for success and 0 for failure, and the explanatory text
' comes back through the ByRef Response argument.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Runtime.CompilerServices
Imports System.Threading

Imports TelraNix
Imports AlveZa.Components.Communications
Imports LanvoVo
Imports AlveZa

Namespace PriveTra
Public Module modOptionCodes

    ''' <summary>
    ''' Kept at module level so the running timer stays referenced and BeginImport can dispose it
    ''' before starting a new one.
    ''' </summary>
    Private OptionCodeImportTimer As System.Threading.Timer

    ''' <summary>
    ''' Separates entries at both levels of the customization data: the outer split yields the
    ''' provider name and its data, and each provider splits that data again.
    ''' </summary>
    Const strDataAttributeDelimiter As String = "|"

    ''' <summary>
    ''' Shape of the per-serial files: a UNITS root holding one UNIT with a required UniqueID, which
    ''' holds one or more OPTIONCODE elements with a required code.
    ''' ImportJohnWelveliaOptionCodeFiles writes files in this shape and
    ''' GetSerialOptionsFromImportedFiles reads them back. Both link codes to their unit through the
    ''' UNIT_Id column the DataSet infers from the nesting.
    ''' </summary>
    Public ReadOnly OPTIONCODE_IMPORTED_SCHEMA As String = "<?xml version=""1.0"" encoding=""UTF-8""?><xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" elementFormDefault=""qualified"">  <xs:element name=""UNITS"">    <xs:complexType>      <xs:sequence>        <xs:element ref=""UNIT""/>      </xs:sequence>    </xs:complexType>  </xs:element>  <xs:element name=""UNIT"">    <xs:complexType>      <xs:sequence>        <xs:element maxOccurs=""unbounded"" ref=""OPTIONCODE""/>      </xs:sequence>      <xs:attribute name=""UniqueID"" use=""required"" type=""xs:NMTOKEN""/>    </xs:complexType>  </xs:element>  <xs:element name=""OPTIONCODE"">    <xs:complexType>      <xs:attribute name=""code"" use=""required"" type=""xs:NMTOKEN""/>    </xs:complexType>  </xs:element></xs:schema>"

    ''' <summary>
    ''' Last result set fetched by GetSerialOptionsFromJDAAT. It is reused only while its VIN row
    ''' still matches the serial being checked; otherwise it is disposed and fetched again.
    ''' </summary>
    Public CachedJDAATQueryResult As DataSet = Nothing

    ''' <summary>
    ''' Returns 1 when the customization is disabled or when everything succeeded, and leaves the
    ''' recipe untouched in the disabled case. Otherwise it returns the first status other than 1,
    ''' from the provider or from applying effects.
    ''' </summary>
    Public Function CheckOptionCodes(ByVal Serial As String, ByVal Model As String, ByRef incRecipe As Recipe, ByRef currentCircuit As Circuit, ByRef Response As String, Optional myRequest As AlveZa.Components.Communications.Request = Nothing) As Integer

        Dim retVal As Integer = 1

        If TelraNix.CustomizationHandler.GetInstance.IsEnabled("OptionCodes") Then

            ' The limit of 3 keeps every later '|' inside the third entry. For
            ' 'X|Directory|a|b|c|d' the provider is 'Directory' and its data is 'a|b|c|d', which
            ' the provider splits again. Fewer than three non-empty entries makes the indexing
            ' below throw.
            Dim CustomData() As String = TelraNix.CustomizationHandler.GetInstance().GetCustomization("OptionCodes").CustomData.Split(New Char() {CChar(strDataAttributeDelimiter)}, 3, StringSplitOptions.RemoveEmptyEntries)
            Dim OptionProvider As String = CustomData(1)
            Dim OptionProviderData As String = CustomData(2)


            Dim ActiveOptionCodes As New List(Of String)

            Dim retValImport As Integer = 1

            ' When the request asks to bypass, codes come from the request's ByPassActiveOptions
            ' list and the configured provider is not consulted at all.
            If myRequest IsNot Nothing AndAlso myRequest.QueryString("ByPassOptionCodes") = 1 Then
                retValImport = GetOptionsFromRequest(ActiveOptionCodes, myRequest, Response)
            Else
                ' Matching is case-insensitive and ignores surrounding spaces. A provider name
                ' that matches no case leaves the list empty with status 1, so effects are still
                ' evaluated but none can match. The SQL and FlatFile cases throw
                ' NotImplementedException to the caller.
                Select Case OptionProvider.Trim.ToUpper
                    Case "SQL".ToUpper
                        Throw New NotImplementedException("SQL Style OptionCode Import Not Implemented Yet.")
                    Case "FlatFile".ToUpper
                        Throw New NotImplementedException("FlatFile Style OptionCode Import Not Implemented Yet.")
                    Case "Directory".ToUpper
                        retValImport = GetSerialOptionsFromImportedFiles(Serial, OptionProviderData, ActiveOptionCodes, Response)
                    Case "JDAAT".ToUpper
                        retValImport = GetSerialOptionsFromJDAAT(Serial, OptionProviderData, ActiveOptionCodes, Response)
                    Case "CAT_SQL_StoredProcedure".ToUpper
                        retValImport = GetSerialOptionsFromCAT_SQL_StoredProcedure(Serial, OptionProviderData, ActiveOptionCodes, Response)
                    Case "CAT_ORACLE".ToUpper
                        retValImport = GetSerialOptionsFromCAT_Oracle(Serial, OptionProviderData, ActiveOptionCodes, Response)
                End Select
            End If

            ' A failed import stops here, so no effects are applied from an incomplete code list.
            If retValImport <> 1 Then
                Return retValImport
            End If

            retVal = UpdateRecipeWithOptionCodeEffects(ActiveOptionCodes, Model, incRecipe, Response)
            If retVal <> 1 Then
                Return retVal
            End If

        End If

        Return retVal
    End Function
    ''' <summary>
    ''' Values stored in the EFFECT 'type' attribute. UpdateRecipeWithOptionCodeEffects applies all
    ''' Base effects, then all Adjustment effects, then all Override effects, and ignores any other
    ''' number.
    ''' </summary>
    Public Enum EffectType
        <Description("New Base Value")> Base = 1
        <Description("Adjustment")> Adjustment = 2
        <Description("Override")> Override = 3
    End Enum

    ''' <summary>
    ''' Writes an empty OptionCodes document from the same schema used for reading. It does so only
    ''' when the file is missing, so an existing edited file is never overwritten.
    ''' </summary>
    Public Sub CreateOptionCodeFileOnEngine()

        Dim DB As New DataSet()
        DB.ReadXmlSchema(New StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""OptionCodes"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""OptionCodes"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OPTION"" minOccurs=""0"" maxOccurs=""unbounded"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""EFFECT"" minOccurs=""0"" maxOccurs=""unbounded"">                      <xs:complexType>                                                <xs:attribute name=""field"" type=""xs:string"" />                        <xs:attribute name=""adjustment"" type=""xs:string"" />						 <xs:attribute name=""type"" type=""xs:int"" />                        <xs:attribute name=""andoption"" type=""xs:string"" />                      </xs:complexType>                    </xs:element>                  </xs:sequence>                  <xs:attribute name=""code"" type=""xs:string"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""modelnum"" type=""xs:string"" />          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))

        Dim OptionsFile As String = Path.Combine(My.Application.Info.DirectoryPath, "Config", "OptionCodes.xml")

        If Not File.Exists(OptionsFile) Then
            DB.WriteXml(OptionsFile)
        End If

    End Sub

    ''' <summary>
    ''' The model must appear exactly once in the file: zero or duplicate MODEL entries, or a model
    ''' with no OPTION rows, return 1 without changing the recipe. Effects already applied stay
    ''' applied if a later one throws, since nothing is rolled back.
    ''' </summary>
    Private Function UpdateRecipeWithOptionCodeEffects(ByRef activeOptions As List(Of String), Model As String, ByRef Recipe As Recipe, ByRef Response As String) As Integer

        Dim retVal As Integer = 1

        Dim DB As New DataSet()
        ' The schema is loaded before ReadXml so the nested MODEL, OPTION and EFFECT elements
        ' become separate tables, linked by the MODEL_Id and OPTION_Id columns used in the selects
        ' below.
        DB.ReadXmlSchema(New StringReader("<?xml version=""1.0"" standalone=""yes""?><xs:schema id=""OptionCodes"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">  <xs:element name=""OptionCodes"" msdata:IsDataSet=""true"" msdata:UseCurrentLocale=""true"">    <xs:complexType>      <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">        <xs:element name=""MODEL"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OPTION"" minOccurs=""0"" maxOccurs=""unbounded"">                <xs:complexType>                  <xs:sequence>                    <xs:element name=""EFFECT"" minOccurs=""0"" maxOccurs=""unbounded"">                      <xs:complexType>                                                <xs:attribute name=""field"" type=""xs:string"" />                        <xs:attribute name=""adjustment"" type=""xs:string"" />						 <xs:attribute name=""type"" type=""xs:int"" />                        <xs:attribute name=""andoption"" type=""xs:string"" />                      </xs:complexType>                    </xs:element>                  </xs:sequence>                  <xs:attribute name=""code"" type=""xs:string"" />                </xs:complexType>              </xs:element>            </xs:sequence>            <xs:attribute name=""modelnum"" type=""xs:string"" />          </xs:complexType>        </xs:element>      </xs:choice>    </xs:complexType>  </xs:element></xs:schema>"))
        Dim OptionsFile As String = Path.Combine(My.Application.Info.DirectoryPath, "Config", "OptionCodes.xml")
        ' Creating the file first lets ReadXml succeed on an empty document when no file exists
        ' yet.
        If Not File.Exists(OptionsFile) Then
            CreateOptionCodeFileOnEngine()
        End If

        ' Reading the file and finding the model happen outside the Try, so a malformed
        ' OptionCodes.xml throws to the caller instead of returning 0.
        DB.ReadXml(OptionsFile)

        ' Single quotes are doubled for the DataTable filter syntax, so a model named O'Neil
        ' becomes modelnum='O''Neil'. A Nothing model matches only an empty modelnum.
        Dim modelRows() As DataRow = DB.Tables("MODEL").Select("modelnum='" & If(Model, "").Replace("'", "''") & "'")

        If modelRows.Count <> 1 Then Return retVal
        Dim modelid As Integer = CInt(modelRows(0)("MODEL_Id"))

        Dim optionRows() As DataRow = DB.Tables("OPTION").Select("MODEL_Id=" & modelid)

        If optionRows.Count = 0 Then Return retVal

        Try

            Dim LstbaseEffects As New List(Of DataRow)
            Dim LstadjustEffects As New List(Of DataRow)
            Dim lstreplaceEffects As New List(Of DataRow)

            For optionRowIndex As Integer = 0 To optionRows.Length - 1
                ' Active codes are compared against the trimmed, upper-cased file code, so a list
                ' entry matches only if it is itself trimmed and upper-case. The request, JDAAT
                ' and directory readers normalize codes this way; the CAT readers add values as
                ' returned.
                If activeOptions.Contains(optionRows(optionRowIndex)("code").ToString.Trim.ToUpper) Then

                    Dim optionId As Integer = CInt(optionRows(optionRowIndex)("Option_Id"))

                    ' Each active option's effects are sorted by type so that, across all options,
                    ' every Base runs before any Adjustment and every Adjustment before any
                    ' Override. Example on one field: base 10, adjustment 2.5 and override 15 give
                    ' 15; without the override the result is 12.5.
                    Dim baseEffects() As DataRow = DB.Tables("EFFECT").Select("OPTION_Id=" & optionId & " AND type=" & EffectType.Base)
                    Dim adjustEffects() As DataRow = DB.Tables("EFFECT").Select("OPTION_Id=" & optionId & " AND type=" & EffectType.Adjustment)
                    Dim replaceEffects() As DataRow = DB.Tables("EFFECT").Select("OPTION_Id=" & optionId & " AND type=" & EffectType.Override)

                    LstbaseEffects.AddRange(baseEffects)
                    LstadjustEffects.AddRange(adjustEffects)
                    lstreplaceEffects.AddRange(replaceEffects)

                End If
            Next

            'base effects replace the value of an existing recipe field or recipe table value
            For Each baseEffect As DataRow In LstbaseEffects

                ' An effect with an andoption fires only when that second code is also active. The
                ' andoption is compared as stored, without trimming or upper-casing.
                If IsDBNull(baseEffect("andoption")) OrElse baseEffect("andoption") = "" OrElse activeOptions.Contains(CStr(baseEffect("andoption"))) Then
                    ' Named recipe fields are tried first and table values second. A name found in
                    ' neither is skipped without logging.
                    If Recipe.RecipeFields(baseEffect("field")) IsNot Nothing Then
                        Dim targetField As RecipeField = Recipe.RecipeFields(baseEffect("field"))

                        ' The owning option's code is looked up again only to make the log entry
                        ' readable.
                        Dim optionCode As String = CStr(DB.Tables("OPTION").Select("OPTION_Id=" & baseEffect("OPTION_Id"))(0)("code"))
                        Log.GetInstance.AddLogItem("Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & baseEffect("field") & "' From: " & targetField.Value & " To: " & baseEffect("adjustment"), LogItem.BeltadorEvents.OptionCodeEffect, LogLevel.INFO)

                        ' Base effects store the adjustment text as given, with no numeric
                        ' conversion.
                        targetField.Value = baseEffect("adjustment")
                    ElseIf Recipe.RecipeTableValues.ContainsKey(baseEffect("field")) Then
                        Dim recipeValue As Object = Recipe.RecipeTableValues.Item(baseEffect("field"))

                        Dim optionCode As String = CStr(DB.Tables("OPTION").Select("OPTION_Id=" & baseEffect("OPTION_Id"))(0)("code"))
                        Log.GetInstance.AddLogItem("Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & baseEffect("field") & "' From: " & recipeValue & " To: " & baseEffect("adjustment"), LogItem.BeltadorEvents.OptionCodeEffect, LogLevel.INFO)

                        Recipe.RecipeTableValues.Item(baseEffect("field")) = baseEffect("adjustment")
                    End If

                End If

            Next

            'adjust effects adjust the value of an existing recipe field
            For Each adjustEffect As DataRow In LstadjustEffects

                ' The same andoption rule as for base effects decides whether this adjustment
                ' runs.
                If IsDBNull(adjustEffect("andoption")) OrElse adjustEffect("andoption") = "" OrElse activeOptions.Contains(CStr(adjustEffect("andoption"))) Then
                    If Recipe.RecipeFields(adjustEffect("field")) IsNot Nothing Then
                        Dim targetField As RecipeField = Recipe.RecipeFields(adjustEffect("field"))
                        Dim previousValue As Object = targetField.Value
                        Dim optionCode As String = CStr(DB.Tables("OPTION").Select("OPTION_Id=" & adjustEffect("OPTION_Id"))(0)("code"))

                        Try
                            ' Both sides are parsed as Double in the current culture and added: a
                            ' field holding '5' with adjustment '-1.5' becomes 3.5. A parse
                            ' failure is logged and the field keeps its previous value.
                            targetField.Value = Double.Parse(CStr(adjustEffect("adjustment"))) + Double.Parse(targetField.Value.ToString)
                        Catch ex As Exception
                            Log.GetInstance.AddLogItem("Failed to apply Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & adjustEffect("field") & "' From: " & previousValue & " To: " & targetField.Value, LogItem.BeltadorEvents.OptionCodeEffectFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
                        End Try

                        ' This entry is written even after a failed parse; in that case From and
                        ' To show the same value.
                        Log.GetInstance.AddLogItem("Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & adjustEffect("field") & "' From: " & previousValue & " To: " & targetField.Value, LogItem.BeltadorEvents.OptionCodeEffect, LogLevel.INFO)

                    ElseIf Recipe.RecipeTableValues.ContainsKey(adjustEffect("field")) Then
                        Dim recipeValue As Object = Recipe.RecipeTableValues.Item(adjustEffect("field"))
                        Dim optionCode As String = CStr(DB.Tables("OPTION").Select("OPTION_Id=" & adjustEffect("OPTION_Id"))(0)("code"))
                        ' For table values the log is written before the addition, and it shows
                        ' the raw adjustment rather than the resulting sum.
                        Log.GetInstance.AddLogItem("Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & adjustEffect("field") & "' From: " & recipeValue & " To: " & adjustEffect("adjustment"), LogItem.BeltadorEvents.OptionCodeEffect, LogLevel.INFO)

                        Try
                            ' Stores a Double sum, not text. On a parse failure the entry keeps
                            ' its old value.
                            Recipe.RecipeTableValues.Item(adjustEffect("field")) = Double.Parse(CStr(adjustEffect("adjustment"))) + Double.Parse(CStr(Recipe.RecipeTableValues.Item(adjustEffect("field"))))
                        Catch ex As Exception
                            Log.GetInstance.AddLogItem("Failed to apply Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & adjustEffect("field") & "' From: " & recipeValue & " To: " & recipeValue, LogItem.BeltadorEvents.OptionCodeEffectFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
                        End Try
                    End If

                End If
            Next

            'replace effects replace the value of existing recipe fields
            For Each replaceEffect As DataRow In lstreplaceEffects

                ' Overrides run last, so their value wins over any base or adjustment on the same
                ' field.
                If IsDBNull(replaceEffect("andoption")) OrElse replaceEffect("andoption") = "" OrElse activeOptions.Contains(CStr(replaceEffect("andoption"))) Then

                    If Recipe.RecipeFields(replaceEffect("field")) IsNot Nothing Then
                        Dim targetField As RecipeField = Recipe.RecipeFields(replaceEffect("field"))

                        Dim optionCode As String = CStr(DB.Tables("OPTION").Select("OPTION_Id=" & replaceEffect("OPTION_Id"))(0)("code"))
                        Log.GetInstance.AddLogItem("Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & replaceEffect("field") & "' From: " & targetField.Value & " To: " & replaceEffect("adjustment"), LogItem.BeltadorEvents.OptionCodeEffect, LogLevel.INFO)

                        targetField.Value = replaceEffect("adjustment")
                    ElseIf Recipe.RecipeTableValues.ContainsKey(replaceEffect("field")) Then
                        Dim recipeValue As Object = Recipe.RecipeTableValues.Item(replaceEffect("field"))

                        Dim optionCode As String = CStr(DB.Tables("OPTION").Select("OPTION_Id=" & replaceEffect("OPTION_Id"))(0)("code"))
                        Log.GetInstance.AddLogItem("Option Code Effect On Model '" & Model & "' with Option '" & optionCode & "'." & vbCrLf & "Updated Field '" & replaceEffect("field") & "' From: " & recipeValue & " To: " & replaceEffect("adjustment"), LogItem.BeltadorEvents.OptionCodeEffect, LogLevel.INFO)

                        Recipe.RecipeTableValues.Item(replaceEffect("field")) = replaceEffect("adjustment")
                    End If

                End If

            Next

        Catch ex As Exception
            ' Any failure while applying effects returns 0 with the model and stack trace in
            ' Response, which CheckOptionCodes passes back unchanged.
            retVal = 0
            Response = "Failed to apply effects to Recipe through Option Codes." & vbCrLf & "Model : " & Model & vbCrLf & "Error Message: " & ex.Message & vbCrLf & ex.StackTrace
            Log.GetInstance.AddLogItem(Response, LogItem.BeltadorEvents.OptionCodeEffectFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
            Return retVal
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Reads the comma-separated ByPassActiveOptions query value, drops empty items and trims and
    ''' upper-cases the rest, so 'a1, b2,,' yields A1 and B2. Codes are appended to the existing
    ''' list. Any exception while reading or splitting returns 0.
    ''' </summary>
    Private Function GetOptionsFromRequest(ByRef activeOptions As List(Of String), ByRef myRequest As AlveZa.Components.Communications.Request, ByRef Response As String) As Integer
        Try
            Dim requestedCodes() As String = myRequest.QueryString("ByPassActiveOptions").Split(New Char() {CChar(",")}, StringSplitOptions.RemoveEmptyEntries)

            For Each activeOption In requestedCodes
                activeOptions.Add(activeOption.Trim.ToUpper)
            Next

        Catch ex As Exception
            Response = "Failed to process Active Optiosn from Request."
            Return 0
        End Try

        Return 1
    End Function

    ''' <summary>
    ''' Loads a temp table of 'Fluid Fill' rows for the unit. The one row whose SecondaryValue is
    ''' 'VIN' must hold the scanned serial, and every row with Value '1' names an active code in its
    ''' SecondaryValue.
    ''' </summary>
    Private Function GetSerialOptionsFromJDAAT(ByVal Serial As String, ByVal dataargs As String, ByRef ActiveOptions As List(Of String), ByRef Response As String) As Integer

        Dim retVal As Integer = 1

        ' Requires exactly four non-empty entries. Only those at positions 1 and 3, the connection
        ' string and the table name, are read.
        Dim CustomData() As String = dataargs.Split(New Char() {CChar(strDataAttributeDelimiter)}, StringSplitOptions.RemoveEmptyEntries)

        If CustomData.Count <> 4 Then
            Response = "Customization Data for JohnWelvelia - JDAAT - Model From VIN in Temp DB is malformed."
            retVal = 0
            Return retVal
        End If

        Dim ConnectionString As String = CustomData(1)
        Dim tableName As String = CustomData(3)

        Dim queryResult As DataSet = Nothing

        Log.GetInstance.AddLogItem($"JDAAT Checking VIN '{Serial}'", LogItem.BeltadorEvents.OptionCodeImportTypeGeneric, "", "", LogLevel.INFO)
        ' The cache is reused only when its single VIN row equals the serial, compared trimmed and
        ' case-insensitively. A mismatch, or a VIN row count other than one, disposes the cache so
        ' the query below runs again.
        If CachedJDAATQueryResult IsNot Nothing Then

            Log.GetInstance.AddLogItem($"JDAAT Have Cache - Checking against '{Serial}'", LogItem.BeltadorEvents.OptionCodeImportTypeGeneric, "", "", LogLevel.INFO)
            ' Find the VIN row in the temp DB - compare it to the serial 
            Dim isCacheValid As Boolean = True
            'Make sure the cache is still for this serial number
            Dim vinRows() As DataRow = CachedJDAATQueryResult.Tables(tableName).Select("PrimaryValue='Fluid Fill' AND SecondaryValue='VIN'")
            If vinRows.Count <> 1 Then
                isCacheValid = False
            Else
                If CStr(vinRows(0)("Value")).Trim.ToUpper <> Serial.Trim.ToUpper Then
                    isCacheValid = False
                End If
            End If

            If isCacheValid = True Then
                Log.GetInstance.AddLogItem($"JDAAT Using Cache for '{Serial}'", LogItem.BeltadorEvents.OptionCodeImportTypeGeneric, "", "", LogLevel.INFO)
                ' A copy is used so later work on this result never alters the cached instance.
                queryResult = CachedJDAATQueryResult.Copy
            Else
                Log.GetInstance.AddLogItem($"JDAAT Bad Cache for Vin -  '{Serial}'", LogItem.BeltadorEvents.OptionCodeImportTypeGeneric, "", "", LogLevel.INFO)
                CachedJDAATQueryResult.Dispose()
                CachedJDAATQueryResult = Nothing
            End If

        Else
            Log.GetInstance.AddLogItem($"JDAAT Cache Was 'Nothing' - '{Serial}'", LogItem.BeltadorEvents.OptionCodeImportTypeGeneric, "", "", LogLevel.INFO)
        End If

        'need to run query against table specified and get some type of dataset of parameters for effects on the Recipe
        If queryResult Is Nothing Then

            ' Runs only when no valid cached result was taken above.
            Using tempConnection As New Data.SqlClient.SqlConnection(ConnectionString)

                Try

                    queryResult = New DataSet

                    Dim parts() As String = Split(ConnectionString, ";")

                    For Each part In parts
                        If part.ToLower.Contains("database") = True Then
                            Dim dbName As String = Mid(part, part.IndexOf("=") + 1).Trim.Replace("=", "").Trim
                        End If
                    Next

                    Try
                        ' Open failures are handled here so they return 0 with a connection
                        ' message; the Finally below still closes the connection.
                        tempConnection.Open()
                    Catch ex As Exception
                        Response = "Customization for JohnWelvelia - JDAAT - Proccess OptionCodes in Temp DB could not establish connection to the database defined in the Connection String."
                        retVal = 0
                        Return retVal
                    End Try

                    ' The table name is concatenated into the SQL text as configured. Only Fluid
                    ' Fill rows are fetched, and these hold both the VIN row and the option rows.
                    Dim strSqlQuery As String = "SELECT * FROM " & tableName & " WHERE PrimaryValue='Fluid Fill';"

                    Dim tempCommand As New Data.SqlClient.SqlCommand(strSqlQuery, tempConnection)
                    Dim sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(tempCommand)

                    ' FillSchema gives the table the source's column types before Fill, and
                    ' clearing rows first means the table holds only this query's result.
                    If queryResult.Tables.Contains(tableName) = False Then
                        Dim tempTable As New DataTable(tableName)
                        sqlDataAdapter.FillSchema(tempTable, SchemaType.Source)
                        queryResult.Tables.Add(tempTable)
                    End If

                    queryResult.Tables(tableName).Rows.Clear()

                    sqlDataAdapter.Fill(queryResult, tableName)

                Catch ex As Exception
                    Response = "Customization for JohnWelvelia - JDAAT - Proccess OptionCodes in Temp DB could not establish connection to the database defined in the Connection String."
                    retVal = 0
                    Return retVal
                Finally
                    Try
                        tempConnection.Close()
                    Catch ex As Exception

                    End Try
                End Try

            End Using

            ' The result is cached before the VIN check, so even a result whose VIN mismatches is
            ' kept until the next call finds it stale.
            CachedJDAATQueryResult = queryResult.Copy
        End If

        'Process result into Active Options
        Dim queryVinRows() As DataRow = queryResult.Tables(tableName).Select("PrimaryValue='Fluid Fill' AND SecondaryValue='VIN'")
        If queryVinRows.Count <> 1 Then
            Response = "There are not the correct number of VIN rows in the tempDB: " & tableName
            retVal = 0
        ElseIf CStr(queryVinRows(0)("Value")).Trim.ToUpper <> Serial.Trim.ToUpper Then
            Response = "The Scanned VIN: " & Serial & " does not match the VIN row in the tempDB: " & tableName & ". Please contact a supervisor to correct this issue."
            retVal = 0
        Else
            Try
                ' Example: rows (VIN, 'ABC123'), (HITCH, '1') and (CAB, '0') with serial 'abc123 '
                ' give the single active code HITCH. The list is cleared first, so this provider
                ' replaces the list rather than extending it.
                Dim activeOptionRows() As DataRow = queryResult.Tables(tableName).Select("PrimaryValue='Fluid Fill' AND Value='1'")
                ActiveOptions.Clear()
                For Each row In activeOptionRows
                    ActiveOptions.Add(row("SecondaryValue").ToString.Trim.ToUpper)
                Next
            Catch ex As Exception
                Response = "Failure setting up Active Options: " & ex.Message & vbCrLf & ex.StackTrace
                retVal = 0
                Return retVal
            End Try
        End If

        Return retVal
    End Function

    Private Function GetSerialOptionsFromCAT_SQL_StoredProcedure(ByVal Serial As String, ByVal dataargs As String, ByRef ActiveOptions As List(Of String), ByRef Response As String) As Integer
        Dim retVal As Integer = 1


        Dim stagingData As New DataSet

        Dim CustomData() As String = dataargs.Split(New Char() {CChar(strDataAttributeDelimiter)}, StringSplitOptions.RemoveEmptyEntries)

        ' Needs exactly six non-empty entries; positions 1, 3 and 5 are read.
        If CustomData.Count <> 6 Then
            Response = "Customization Data for Option Code Import is Malformed"
            retVal = 0
            Return retVal
        End If

        Dim ConnectionString As String = CustomData(1)
        Dim StoredProcedureName As String = CustomData(3)
        Dim SecondsBetweenImports As String = CustomData(5)

        Using sqlConnection As New Data.SqlClient.SqlConnection

            Try


                sqlConnection.ConnectionString = ConnectionString
                sqlConnection.Open()

                Using sqlCommand As New SqlClient.SqlCommand
                    sqlCommand.CommandType = CommandType.StoredProcedure
                    sqlCommand.CommandText = StoredProcedureName
                    sqlCommand.Parameters.AddWithValue("@SerialNumber", Serial)
                    sqlCommand.Connection = sqlConnection

                    Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapter.Fill(stagingData)
                    End Using
                End Using


            Catch ex As Exception
                Response = $"Option Code CAT SQL Stored Procedure Failure. EX: {ex.Message} @ {ex.StackTrace}"
                ' Exit Try still runs the Finally, and execution continues to the result
                ' processing below with an empty DataSet.
                Exit Try
            Finally
                sqlConnection.Close()
            End Try

        End Using

        Try

            ' Having no table, or no AttachmentNumber column, is treated as a unit without
            ' options: it is logged but not reported as an error.
            If stagingData.Tables.Count > 0 AndAlso stagingData.Tables(0).Columns.Contains("AttachmentNumber") Then
                For Each rw As DataRow In stagingData.Tables(0).Rows
                    ActiveOptions.Add(CType(rw("AttachmentNumber"), String))
                Next
            Else
                Log.GetInstance.AddLogItem("Option Code for CAT SQL Stored Procedure did not return any rows. This may not be an error.", LogItem.BeltadorEvents.OptionCodeImportTypeCAT, LogLevel.INFO)
            End If

        Catch ex As Exception
            Response = $"Option Code CAT SQL Stored Procedure Result Processing Failure. EX: {ex.Message} @ {ex.StackTrace}"
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Builds and runs an Oracle query for the serial and appends the values of the result column
    ''' from the first table, as returned. As with the stored procedure reader, failures are logged
    ''' and put in Response while the status stays 1.
    ''' </summary>
    Private Function GetSerialOptionsFromCAT_Oracle(ByVal Serial As String, ByVal dataargs As String, ByRef ActiveOptions As List(Of String), ByRef Response As String) As Integer
        Dim retVal As Integer = 1


        Dim stagingData As New DataSet

        Dim CustomData() As String = dataargs.Split(New Char() {CChar(strDataAttributeDelimiter)}, StringSplitOptions.RemoveEmptyEntries)

        ' At least eight non-empty entries are required, read at positions 1, 3, 5 and 7. A tenth
        ' entry, at position 9, supplies a custom query.
        If CustomData.Count < 8 Then
            Response = "Customization Data for Option Code Import is Malformed"
            retVal = 0
            Return retVal
        End If

        Dim ConnectionString As String = CustomData(1)
        Dim TableName As String = CustomData(3).Trim
        Dim QueryParameterName As String = CustomData(5).Trim
        Dim ResultColumnName As String = CustomData(7).Trim
        Dim SerialColumnName As String = Nothing
        ' Doubling single quotes keeps the serial a single literal inside quoted text: O'B becomes
        ' O''B.
        Dim escapedSerial As String = If(Serial, "").Replace("'", "''")
        Dim SqlQueryString As String
        If CustomData.Count >= 10 Then
            SqlQueryString = CustomData(9).Trim
            ' A custom query refers to the serial through the @ScanSerial placeholder. It is
            ' replaced by plain text substitution, not a bound parameter, so the query must put
            ' its own quotes around it.
            SqlQueryString = SqlQueryString.Replace("@ScanSerial", $"{escapedSerial}")
        Else
            SqlQueryString = ""
        End If


        ' The serial column name is never taken from the data, so this default always applies.
        If String.IsNullOrEmpty(SerialColumnName) OrElse SerialColumnName.ToUpper = "DEFAULT" Then
            SerialColumnName = "SERIAL_NBR"
        End If

        ' An entry that is whitespace only, or the word DEFAULT in any case, falls back to the
        ' built-in value. The same rule holds for the names and the query that follow.
        If String.IsNullOrEmpty(TableName) OrElse TableName.ToUpper = "DEFAULT" Then
            TableName = "NLR_DEVICEWISE.IPV_ATTACHMENTS"
        End If

        If String.IsNullOrEmpty(QueryParameterName) OrElse QueryParameterName.ToUpper = "DEFAULT" Then
            QueryParameterName = "@VIN"
        End If

        If String.IsNullOrEmpty(ResultColumnName) OrElse ResultColumnName.ToUpper = "DEFAULT" Then
            ResultColumnName = "ATTACH_NBR"
        End If

        If String.IsNullOrEmpty(SqlQueryString) OrElse SqlQueryString.ToUpper = "DEFAULT" Then
            ' With all defaults and serial 'ABC', the query is SELECT ATTACH_NBR FROM
            ' NLR_DEVICEWISE.IPV_ATTACHMENTS WHERE SERIAL_NBR = 'ABC'.
            SqlQueryString = $"SELECT {ResultColumnName} FROM {TableName} WHERE {SerialColumnName} = '{escapedSerial}'"
        End If

        Log.GetInstance.AddLogItem($"Running Query on Serial '{Serial}' for CAT_ORACLE Option Code: {SqlQueryString}", AlveZa.LogItem.BeltadorEvents.OptionCodeImportTypeCAT, LogLevel.INFO)
        Using oracleConnection As New Oracle.ManagedDataAccess.Client.OracleConnection

            Try


                oracleConnection.ConnectionString = ConnectionString
                oracleConnection.Open()

                Using sqlCommand As New Oracle.ManagedDataAccess.Client.OracleCommand
                    sqlCommand.CommandType = CommandType.Text
                    sqlCommand.CommandText = SqlQueryString
                    sqlCommand.Connection = oracleConnection

                    Using sqlDataAdapter As New Oracle.ManagedDataAccess.Client.OracleDataAdapter(sqlCommand)
                        sqlDataAdapter.Fill(stagingData)
                    End Using
                End Using


            Catch ex As Exception
                Response = $"Option Code CAT Oracle Failure. EX: {ex.Message} @ {ex.StackTrace}"
                Log.GetInstance.AddLogItem("Option Code for CAT Oracle Error.", AlveZa.LogItem.BeltadorEvents.OptionCodeImportFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
                ' Exit Try leads through Finally to the processing below, which then finds no
                ' tables.
                Exit Try
            Finally
                oracleConnection.Close()
            End Try

        End Using

        Try

            If stagingData.Tables.Count > 0 AndAlso stagingData.Tables(0).Columns.Contains(ResultColumnName) Then
                For Each rw As DataRow In stagingData.Tables(0).Rows
                    ActiveOptions.Add(CType(rw(ResultColumnName), String))
                Next

                ' The joined list includes any codes already in ActiveOptions before this call,
                ' not only the ones just added.
                Log.GetInstance.AddLogItem($"Option Code for CAT Oracle: Rows - {stagingData.Tables(0).Rows.Count} - Codes - {String.Join(",", ActiveOptions)}.", AlveZa.LogItem.BeltadorEvents.OptionCodeImportTypeCAT, LogLevel.INFO)
                If stagingData.Tables(0).Rows.Count > 0 Then
                    ' Logs the first row's raw values so it can be checked which column holds the
                    ' codes.
                    Log.GetInstance.AddLogItem($"Option Code for CAT Oracle: ""Row 0 - {String.Join(",", stagingData.Tables(0).Rows(0).ItemArray)} "".", AlveZa.LogItem.BeltadorEvents.OptionCodeImportTypeCAT, LogLevel.INFO)
                End If

            Else
                Log.GetInstance.AddLogItem("Option Code for CAT Oracle did not return any rows. This may not be an error.", AlveZa.LogItem.BeltadorEvents.OptionCodeImportTypeCAT, LogLevel.INFO)
            End If

        Catch ex As Exception
            Response = $"Option Code CAT Oracle Result Processing Failure. EX: {ex.Message} @ {ex.StackTrace}"
            Log.GetInstance.AddLogItem("Option Code for CAT Oracle Error.", AlveZa.LogItem.BeltadorEvents.OptionCodeImportFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
        End Try


        Return retVal
    End Function

    ''' <summary>
    ''' Reads &lt;directory&gt;\&lt;serial&gt;.xml written by the importer and appends its codes
    ''' trimmed and upper-cased. Returns 0 when the serial would lead outside the directory, when
    ''' the directory or file is missing, when the file has no UNIT for the serial, or on any read
    ''' error.
    ''' </summary>
    Private Function GetSerialOptionsFromImportedFiles(ByVal Serial As String, ByVal dataargs As String, ByRef ActiveOptions As List(Of String), ByRef Response As String) As Integer

        Dim retVal As Integer = 1

        Dim CustomData() As String = dataargs.Split(New Char() {CChar(strDataAttributeDelimiter)}, StringSplitOptions.RemoveEmptyEntries)

        ' Needs exactly six non-empty entries. Only position 1 is used here; the same data string
        ' also feeds the timer-driven importer, which reads the other entries.
        If CustomData.Count <> 6 Then
            Response = "Customization Data for Option Code Import is Malformed"
            retVal = 0
            Return retVal
        End If

        Try
            ' Only the directory part of the entry is used: 'C:\Options\any.xml' and 'C:\Options\'
            ' both give 'C:\Options'.
            Dim OptionDirectory As String = IO.Path.GetDirectoryName(CustomData(1))
            Dim OptionCodeFile As String = IO.Path.Combine(OptionDirectory, String.Format("{0}.xml", Serial))

            ' A serial containing path parts such as '..\x' resolves outside the directory and is
            ' refused before any file access.
            If Not IsPathInsideDirectory(OptionCodeFile, OptionDirectory) Then
                Response = String.Format("Option Code File Name for Unit '{0}' Is Not Valid. Unit's OptionCodes Cannot Be Validated.", Serial)
                retVal = 0
                Return retVal
            End If

            If Not Directory.Exists(OptionDirectory) Then
                Response = String.Format("Option Code Directory '{0}' Does Not Exist. Unit's OptionCodes Cannot Be Validated.", OptionDirectory)
                retVal = 0
                Return retVal
            ElseIf Not File.Exists(OptionCodeFile) Then
                Response = String.Format("Option Code File for Unit '{0}' Does Not Exist at '{1}'. Unit's OptionCodes Cannot Be Validated.", Serial, OptionCodeFile)
                retVal = 0
                Return retVal
            End If

            Dim DB As New DataSet()
            DB.ReadXmlSchema(New StringReader(OPTIONCODE_IMPORTED_SCHEMA))
            DB.ReadXml(OptionCodeFile)

            ' UniqueID must equal the serial exactly. If several UNIT rows match, only the first
            ' one's codes are taken.
            Dim unitRows() As DataRow = DB.Tables("Unit").Select(String.Format("UniqueID = '{0}'", If(Serial, "").Replace("'", "''")))

            If unitRows.Length <= 0 Then
                Response = String.Format("Option Code File for Unique ID '{0}' is Malformed. Option Codes Cannot Be Processed.", Serial)
                retVal = 0
                Return retVal
            End If

            Dim unitId As Integer = CInt(unitRows(0)("UNIT_Id"))
            Dim codeRows() As DataRow = DB.Tables("OPTIONCODE").Select(String.Format("UNIT_Id={0}", unitId))

            For Each row In codeRows
                ActiveOptions.Add(row("code").ToString.Trim.ToUpper)
            Next

        Catch ex As Exception
            Response = "Failure setting up Active Options: " & ex.Message & vbCrLf & ex.StackTrace
            retVal = 0
            Return retVal
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Converts every *.prp file in the source directory into a per-serial XML file in the option
    ''' directory, then deletes files there older than the configured number of days. The return
    ''' value is untyped and holds 1 or 0.
    ''' </summary>
    Public Function ImportJohnWelveliaOptionCodeFiles(ByVal OptionData As String, ByRef Response As String)

        Dim retVal As Integer = 1

        Dim CustomData() As String = OptionData.Split(New Char() {CChar(strDataAttributeDelimiter)}, StringSplitOptions.RemoveEmptyEntries)

        ' Positions 1, 3 and 5 hold the option directory path, the source path and the day count.
        ' Only the directory parts of the two paths are used.
        If CustomData.Count <> 6 Then
            Response = "Customization Data for Option Code Import is Malformed"
            retVal = 0
            Return retVal
        End If

        Try
            Dim OptionDirectory As String = IO.Path.GetDirectoryName(CustomData(1))
            Dim OptionBackupDirectory As String = IO.Path.Combine(OptionDirectory, "Do Not Delete")
            Dim PO30DevSrv2ImportDirectory As String = IO.Path.GetDirectoryName(CustomData(3))
            ' A day count that is not an integer throws and ends the run with 0 before any file is
            ' touched.
            Dim KeepDaysOfOptionFiles As Integer = Integer.Parse(CustomData(5))

            If Not OptionDirectory.EndsWith("\") Then OptionDirectory &= "\"

            If Not Directory.Exists(PO30DevSrv2ImportDirectory) Then
                Response = String.Format("Source Option Code Directory '{0}' Does Not Exist.", PO30DevSrv2ImportDirectory)
                retVal = 0
                Return retVal
            End If

            ' The target directory is created on demand, whereas a missing source directory ends
            ' the run.
            If Not Directory.Exists(OptionDirectory) Then
                Directory.CreateDirectory(OptionDirectory)
            End If

            ' Only the top level of the source is scanned. The .prp files are left in place, so
            ' every run rewrites the XML for each of them.
            For Each PrpFile In Directory.GetFiles(PO30DevSrv2ImportDirectory, "*.prp")

                Dim DB As New DataSet()
                DB.ReadXmlSchema(New StringReader(OPTIONCODE_IMPORTED_SCHEMA))

                Dim unitRow As DataRow = DB.Tables("UNIT").NewRow
                Dim serialNumberEntry As String = ""
                Dim optionListEntry As String = ""

                ' The file is read line by line; if a key appears more than once, the last
                ' matching line wins.
                Using prpReader As TextReader = File.OpenText(PrpFile)
                    Dim line As String = prpReader.ReadLine()
                    While line IsNot Nothing
                        If line.StartsWith("17VehicleSerialNum", StringComparison.CurrentCultureIgnoreCase) Then
                            serialNumberEntry = line
                        ElseIf line.StartsWith("OPTION_LIST", StringComparison.CurrentCultureIgnoreCase) Then
                            optionListEntry = line
                        End If
                        line = prpReader.ReadLine()
                    End While
                End Using

                ' The serial is the text between the first and second '=', so
                ' '17VehicleSerialNum=ABC123' gives ABC123. A file with no serial line has nothing
                ' after '=', so the indexing throws and the outer Catch ends the whole run with 0,
                ' leaving later files unprocessed.
                Dim serialNumber As String = Split(serialNumberEntry, "=")(1).Trim
                unitRow.SetField(Of String)("UniqueID", serialNumber)
                DB.Tables("UNIT").Rows.Add(unitRow)

                ' UNIT_Id is read after Rows.Add, once the DataSet has assigned the key that links
                ' the code rows below to this unit.
                Dim unitRowId As Integer = CInt(unitRow("UNIT_Id"))

                ' The prefix removal is case-sensitive, while the line match above was not. Quotes
                ' are stripped and spaces trimmed, so OPTION_LIST='A1', 'B2' yields A1 and B2.
                ' Case is kept here and normalized when the file is read back.
                For Each code In optionListEntry.Replace("OPTION_LIST=", "").Split(New Char() {CChar(",")}, StringSplitOptions.RemoveEmptyEntries)
                    Dim optionCodeRow As DataRow = DB.Tables("OPTIONCODE").NewRow
                    optionCodeRow.SetField(Of String)("code", code.Replace("'", "").Trim)
                    optionCodeRow.SetField(Of Integer)("UNIT_Id", unitRowId)
                    DB.Tables("OPTIONCODE").Rows.Add(optionCodeRow)
                Next

                Dim OptionCodeFile As String = IO.Path.Combine(OptionDirectory, String.Format("{0}.xml", serialNumber))
                ' A serial that would place the file outside the option directory is skipped, and
                ' the loop moves on.
                If Not IsPathInsideDirectory(OptionCodeFile, OptionDirectory) Then
                    Continue For
                End If
                ' WriteXml overwrites any existing file for the same serial.
                DB.WriteXml(OptionCodeFile)
            Next

            Dim Dir As New DirectoryInfo(OptionDirectory)

            Dim BackupFiles As New List(Of String)

            If Directory.Exists(OptionBackupDirectory) Then
                BackupFiles = Directory.GetFiles(OptionBackupDirectory).ToList
            End If

            ' Only top-level files of the option directory are considered. A failure on one file
            ' is ignored so the rest are still checked.
            For Each oldFile As FileInfo In Dir.GetFiles
                Try
                    If BackupFiles.Contains(oldFile.FullName) Then
                        Continue For
                    End If

                    ' DateDiff by day counts the calendar-day boundaries crossed since creation.
                    ' With a keep value of 7, a file created 8 days ago is deleted and one created
                    ' 7 days ago stays.
                    Dim daysOld As Long = DateDiff(DateInterval.Day, oldFile.CreationTime, Now)

                    If daysOld > KeepDaysOfOptionFiles Then
                        oldFile.Delete()
                    End If
                Catch ex As Exception
                    'Do nothing
                End Try
            Next

        Catch ex As Exception
            Response = "Failure Importing John Welvelia PRP Files: " & ex.Message & vbCrLf & ex.StackTrace
            retVal = 0
            Return retVal
        End Try


        Return retVal
    End Function

    ''' <summary>
    ''' Starts the periodic import only for the Directory provider; the other providers read their
    ''' sources on demand in CheckOptionCodes. Calling this again replaces the existing timer rather
    ''' than adding a second one.
    ''' </summary>
    Public Sub BeginImport()
        If TelraNix.CustomizationHandler.GetInstance.IsEnabled("OptionCodes") Then
            Try
                Dim CustomData() As String = TelraNix.CustomizationHandler.GetInstance.GetCustomization("OptionCodes").CustomData.Split(New Char() {CChar(strDataAttributeDelimiter)}, 3, StringSplitOptions.RemoveEmptyEntries)
                ' Unlike CheckOptionCodes, this check does not trim the provider name, so
                ' surrounding spaces keep the timer from starting.
                If CustomData(1).ToUpper = "DIRECTORY".ToUpper Then
                    If OptionCodeImportTimer IsNot Nothing Then
                        OptionCodeImportTimer.Dispose()
                        OptionCodeImportTimer = Nothing
                    End If
                    ' A due time of 0 runs the first import at once on a thread-pool thread, then
                    ' every 300000 ms, which is five minutes. The timer does not wait for a
                    ' previous run, so an import that takes longer overlaps the next one.
                    OptionCodeImportTimer = New Threading.Timer(Sub()
                                                                    Dim tempResponse As String = ""
                                                                    Try
                                                                        ' The import's untyped result is converted to check
                                                                        ' for status 1. Failures are only logged, since no
                                                                        ' caller waits on the timer.
                                                                        If CInt(ImportJohnWelveliaOptionCodeFiles(CustomData(2), tempResponse)) <> 1 Then
                                                                            Log.GetInstance.AddLogItem($"Failed Running OptionCode Import Directory Type with Data '{CustomData(2)}'. Response Message: '{tempResponse}'.", LogItem.BeltadorEvents.OptionCodeImportFailed, LogLevel.INFO)
                                                                        End If
                                                                    Catch ex As Exception
                                                                        Log.GetInstance.AddLogItem($"Failed Running OptionCode Import Directory Type with Data '{CustomData(2)}'.", LogItem.BeltadorEvents.OptionCodeImportFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
                                                                    End Try
                                                                End Sub, Nothing, 0, 300000)
                End If
            Catch ex As Exception
                Log.GetInstance.AddLogItem("Failed to start OptionCode Import.", LogItem.BeltadorEvents.OptionCodeImportFailed, ex.Message, ex.StackTrace, LogLevel.INFO)
            End Try
        End If


    End Sub

    Public Sub CleanUp()
    End Sub

    ''' <summary>
    ''' Resolves both paths to absolute form and checks that the candidate starts with the base plus
    ''' a separator, so 'C:\Opt' does not admit 'C:\Options\x.xml'. An empty base is taken as the
    ''' current directory, and the comparison ignores case.
    ''' </summary>
    Private Function IsPathInsideDirectory(ByVal candidatePath As String, ByVal baseDirectory As String) As Boolean
        Dim fullBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDirectory), ".", baseDirectory))
        If Not fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then fullBase &= Path.DirectorySeparatorChar
        Return Path.GetFullPath(candidatePath).StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function

End Module
End Namespace
