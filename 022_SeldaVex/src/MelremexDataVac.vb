' Shows a modal dialog where an operator picks a sales order and its test settings, then reports
' the choice through the SelectionMade event. The caller passes the operator ID through
' ShowDialog. Load looks that ID up in an employee table and then fills the combo boxes from an
' order table. Both tables are queried from Oracle, and each successful result is written to an
' XML file beside the executable; when a query fails, that XML file is read instead. Continue
' packs the selections into one ampersand-separated string with an Ok response, while Cancel and
' the failures in Load send Failed with "CANCEL" and close the form.
Imports Oracle.ManagedDataAccess.Client
Imports TelraNix

Public Class MelremexDataVac

    ''' <summary>
    ''' Order rows read by SetData, replaced in Load by either the query result or the cached XML.
    ''' </summary>
    Private dsMelremex As New DataSet

    ''' <summary>
    ''' Employee rows that Load searches by badge number.
    ''' </summary>
    Private dsEmployees As New DataSet

    ''' <summary>
    ''' Folder of the executable; Load appends a trailing backslash so the XML file names can be
    ''' concatenated directly.
    ''' </summary>
    Private sAppPath As String = Application.StartupPath

    ''' <summary>
    ''' Set by ShowDialog before the base dialog opens, so it is already filled when Load runs; Load
    ''' may replace it with the fixed badge.
    ''' </summary>
    Private sOperatorName As String

    ''' <summary>
    ''' Holds one order row's values as strings. Instances go straight into cboSO, and
    ''' cboSO_SelectedIndexChanged reads them back to set the other combos.
    ''' </summary>
    Private Class SalesOrder

        Private sOrderNumber As String
        Private sSize As String
        Private sModel As String
        Private STest As String
        Private sType As String
        Private sTestType As String
        Private sIsFrame4 As String

        Public Sub New(sORD As String, sSZ As String, sMod As String, sTst As String,
                       sTyp As String, sTstTyp As String, sFRM4 As String)
            sOrderNumber = sORD
            sSize = sSZ
            sModel = sMod
            STest = sTst
            sType = sTyp
            sTestType = sTstTyp
            sIsFrame4 = sFRM4
        End Sub

        Public Property IsFrame4() As String
            Get
                Return sIsFrame4
            End Get
            Set(ByVal value As String)
                sIsFrame4 = value
            End Set
        End Property

        Public Property TestType() As String
            Get
                Return sTestType
            End Get
            Set(ByVal value As String)
                sTestType = value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return sType
            End Get
            Set(ByVal value As String)
                sType = value
            End Set
        End Property

        Public Property Test() As String
            Get
                Return STest
            End Get
            Set(ByVal value As String)
                STest = value
            End Set
        End Property

        Public Property Model() As String
            Get
                Return sModel
            End Get
            Set(ByVal value As String)
                sModel = value
            End Set
        End Property

        Public Property Size() As String
            Get
                Return sSize
            End Get
            Set(ByVal value As String)
                sSize = value
            End Set
        End Property

        Public Property OrderNumber() As String
            Get
                Return sOrderNumber
            End Get
            Set(ByVal value As String)
                sOrderNumber = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Raised with Ok and the packed result string from Continue, and with Failed and "CANCEL" from
    ''' Cancel and from each failure path in Load.
    ''' </summary>
    Public Event SelectionMade(ByVal sender As Object, ByVal e As SalesOrderChoiceEvenArgs)

    ''' <summary>
    ''' Each query opens a fresh connection with this string, taken from the customization entry
    ''' named MELREMEX_LAX_SALESORDERLOAD.
    ''' </summary>
    Private Function GetConnectionString() As String
        Return CustomizationHandler.GetInstance().GetCustomization("MELREMEX_LAX_SALESORDERLOAD").CustomData.ToString()
    End Function

    Private Sub MelremexDataVac_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If (Not sAppPath.EndsWith("\")) Then sAppPath = sAppPath + "\"
        ' Nothing means the query failed. A successful result overwrites the cached file so a
        ' later load can still work when the query fails.
        dsEmployees = GetMelremexEmployees()

        If (dsEmployees Is Nothing) Then
            Try
                dsEmployees = New DataSet
                dsEmployees.ReadXml(sAppPath + "MelremexEmployees.xml")
            Catch ex As Exception
                MsgBox("Failed to retrieve any user information.", MsgBoxStyle.Exclamation, "User Information Failure")
                RaiseEvent SelectionMade(Me, New SalesOrderChoiceEvenArgs(SalesOrderChoiceEvenArgs.SalesOrderResponseType.Failed, "CANCEL"))
                Me.Close()
                Exit Sub
            End Try
        Else
            dsEmployees.WriteXml(sAppPath + "MelremexEmployees.xml")
        End If

        'find badge ID in dataset here
        If (sOperatorName.ToUpper = "SVCVENDOR") Then
            sOperatorName = "19335"
        End If

        Dim ahOP As DataRow()
        Try
            ' The filter is built as column=value with no quotes, so badge 1234 gives
            ' "BADGE_NBR=1234". Any error thrown by Select is treated the same as finding no row.
            ahOP = dsEmployees.Tables(0).Select(sBadgeNumberField + "=" + sOperatorName)
        Catch ex As Exception
            ahOP = New DataRow() {}
        End Try

        ' An unknown badge other than the fixed one ends the dialog with Failed before any order
        ' data is fetched.
        If (ahOP.Length = 0 And sOperatorName <> "19335") Then
            MsgBox("No Information Exists for Badge #" + sOperatorName, MsgBoxStyle.Exclamation, "User Violation")
            RaiseEvent SelectionMade(Me, New SalesOrderChoiceEvenArgs(SalesOrderChoiceEvenArgs.SalesOrderResponseType.Failed, "CANCEL"))
            Me.Close()
            Exit Sub
        ElseIf sOperatorName = "19335" Then
            txtOperatorFullName.Text = "Sample Equipment, Inc."
            txtClockNumber.Text = "19335"
        Else
            ' When several rows share the badge, the first match supplies the name and clock
            ' number.
            txtOperatorFullName.Text = ahOP(0).Item(sFirstNameField) & " " & ahOP(0).Item(sLastNameField)
            txtClockNumber.Text = ahOP(0).Item(sClockNumberField)
        End If

        txtBadgeNumber.Text = sOperatorName
        ' Uses the same query-then-cache fallback as the employee data, but the form caption tells
        ' the operator whether live or cached data is shown.
        dsMelremex = GetMelremexData()

        If (dsMelremex Is Nothing) Then

            Me.Text = "Data Retrieval Failed, using Cached Information."

            Try
                dsMelremex = New DataSet
                dsMelremex.ReadXml(sAppPath + "MelremexData.xml")

            Catch ex As Exception
                Me.Text = "No Data Available."
                MsgBox("Oracle Data Retrieval and Cached Data Retrieval Both Failed.", MsgBoxStyle.Critical, "Fatal Error")
                RaiseEvent SelectionMade(Me, New SalesOrderChoiceEvenArgs(SalesOrderChoiceEvenArgs.SalesOrderResponseType.Failed, "CANCEL"))
                Me.Close()
                Exit Sub
            End Try

        Else
            Me.Text = "Data Retrieval Successful."
            dsMelremex.WriteXml(sAppPath + "MelremexData.xml")
        End If

        ' Reached only when both datasets loaded; focus goes to txtSO so the operator can type an
        ' order number straight away.
        SetData()
        txtSO.Focus()

    End Sub

    ''' <summary>
    ''' Shadows Form.ShowDialog so the operator ID is stored before Load runs. It returns nothing,
    ''' so callers learn the outcome only from SelectionMade.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal sOPID As String)

        sOperatorName = sOPID
        MyBase.ShowDialog()

    End Sub

    ''' <summary>
    ''' Builds one SalesOrder per order row, in table order (ascending ORDER_NBR when the data is
    ''' live), and collects the distinct values for the five attribute combos. Only ORDER_NBR is
    ''' trimmed; the other values stay as read, and the same untrimmed strings go into both
    ''' SalesOrder and the combos, so SetCombo can match them later.
    ''' </summary>
    Private Sub SetData()

        Me.cboSO.Items.Clear()
        cboSO.DisplayMember = "OrderNumber"
        cboSO.ValueMember = "OrderNumber"

        For r As Integer = 0 To dsMelremex.Tables(0).Rows.Count - 1

            Dim row As DataRow = dsMelremex.Tables(0).Rows(r)
            Dim oOrder As New SalesOrder(Trim(row.Item("ORDER_NBR")), row.Item("EVSZ"), row.Item("MODL"), row.Item("TEST"), row.Item("CHILLER_TYPE"),
                             row.Item("RUN_TEST_TYPE"), row.Item("FRAME4"))

            Me.cboSO.Items.Add(oOrder)
            AddUniqueComboItem(cboModel, row.Item("MODL"))
            AddUniqueComboItem(cboType, row.Item("CHILLER_TYPE"))
            AddUniqueComboItem(cboRunTest, row.Item("RUN_TEST_TYPE"))
            AddUniqueComboItem(cboSize, row.Item("EVSZ"))
            AddUniqueComboItem(cboFrame4, row.Item("FRAME4"))
            row = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Linear scan by ToString keeps first-seen order, so MODL values A, B, A add only A and then
    ''' B.
    ''' </summary>
    Private Sub AddUniqueComboItem(ByVal cbo As ComboBox, ByVal sValue As String)

        Dim bFound As Boolean = False

        For i As Integer = 0 To cbo.Items.Count - 1

            If (cbo.Items(i).ToString = sValue) Then
                bFound = True
                Exit For
            End If

        Next

        If (Not bFound) Then cbo.Items.Add(sValue)

    End Sub

    ''' <summary>
    ''' This field and the field names below are used by Load and GetMelremexEmployees; they are set
    ''' at construction, so they hold their values before Load runs even though they appear later in
    ''' the class.
    ''' </summary>
    Private sViewName As String = "DBO.VW_VACRISE_SYSTEM_EMP_DATA"

    Private sFirstNameField As String = "FIRSTNAME"

    Private sLastNameField As String = "LASTNAME"

    Private sClockNumberField As String = "CLOCK_NBR"

    Private sBadgeNumberField As String = "BADGE_NBR"

    ''' <summary>
    ''' Selects the first order whose number exactly equals the typed text. While nothing matches,
    ''' the previous selection stays in place.
    ''' </summary>
    Private Sub txtSO_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSO.TextChanged

        For i As Integer = 0 To cboSO.Items.Count - 1
            If (cboSO.Items(i).OrderNumber = txtSO.Text) Then
                cboSO.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies the selected order's values into the five attribute combos, resets Extended Evac to
    ''' its first entry (which Continue reports as NO) and enables Continue.
    ''' </summary>
    Private Sub cboSO_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSO.SelectedIndexChanged

        Dim oOrder As SalesOrder = Nothing

        Try
            ' If the cast fails, the handler exits and leaves the combos unchanged.
            oOrder = DirectCast(cboSO.SelectedItem, SalesOrder)
        Catch ex As Exception
            Exit Sub
        End Try

        SetCombo(Me.cboSize, oOrder.Size)
        SetCombo(Me.cboModel, oOrder.Model)
        SetCombo(Me.cboRunTest, oOrder.TestType)
        SetCombo(Me.cboType, oOrder.Type)
        SetCombo(Me.cboFrame4, oOrder.IsFrame4)
        cboExtendedEvac.SelectedIndex = 0
        cmdContinue.Enabled = True

    End Sub

    ''' <summary>
    ''' Selects the first item whose text equals the value; if none matches, the combo keeps its
    ''' current selection.
    ''' </summary>
    Private Sub SetCombo(ByVal cbo As ComboBox, ByVal sValue As String)

        For i As Integer = 0 To cbo.Items.Count - 1
            If (cbo.Items(i).ToString = sValue) Then
                cbo.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns every row of the view in sViewName, or Nothing on any error, which Load takes as the
    ''' signal to read the cached file. The connection is closed in Finally on both paths.
    ''' </summary>
    Private Function GetMelremexEmployees() As DataSet

        Dim dsEmp As New DataSet
        Dim cn As OracleConnection = New OracleConnection(GetConnectionString())

        Try
            cn.Open()
            Dim ora As OracleCommand = New OracleCommand
            ora.CommandType = CommandType.Text
            ora.Connection = cn
            ora.CommandText = "SELECT * FROM " + sViewName
            Dim oda As New OracleDataAdapter(ora)
            oda.Fill(dsEmp)
        Catch ex As Exception
            dsEmp = Nothing
        Finally
            cn.Close()
        End Try

        Return dsEmp

    End Function

    ''' <summary>
    ''' Returns Nothing on error, as GetMelremexEmployees does. The selected column names must match
    ''' the ones SetData reads.
    ''' </summary>
    Private Function GetMelremexData() As DataSet

        Dim dsE As New DataSet

        Dim cn As OracleConnection = New OracleConnection(GetConnectionString())

        Try
            cn.Open()

            Dim ora As OracleCommand = New OracleCommand
            ora.CommandType = CommandType.Text
            ora.Connection = cn
            ora.CommandText = "SELECT V.ORDER_NBR, V.EVSZ, V.MODL, V.TEST, V.CHILLER_TYPE, V.RUN_TEST_TYPE, " +
                              "V.FRAME4 FROM DBO.VW_VACRISE_SYSTEM_DATA V ORDER BY V.ORDER_NBR ASC"
            Dim oda As New OracleDataAdapter(ora)
            oda.Fill(dsE)
        Catch ex As Exception
            dsE = Nothing
        Finally
            cn.Close()
        End Try

        Return dsE

    End Function

    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click

        Dim sResults As String = ""

        ' Builds pairs like "Serial Number=...&Model Number=...&...&Extended Evac=NO". The "Model
        ' Number" key carries the cboSize value and "Modl Type" carries the cboModel value.
        ' Extended Evac is NO only for index 0 and YES for any other index.
        sResults = "Serial Number=" & cboSO.SelectedItem.OrderNumber & "&Model Number=" & cboSize.SelectedItem.ToString() &
            "&Chiller Type=" & cboType.SelectedItem.ToString() & "&Modl Type=" & cboModel.SelectedItem.ToString() &
            "&RunTest Type=" & cboRunTest.SelectedItem.ToString() & "&Operator Full Name=" & txtOperatorFullName.Text &
            "&Operator Clock=" & txtClockNumber.Text & "&Frame 4=" & cboFrame4.SelectedItem.ToString() & "&Extended Evac=" &
            IIf(cboExtendedEvac.SelectedIndex = 0, "NO", "YES")

        RaiseEvent SelectionMade(Me, New SalesOrderChoiceEvenArgs(SalesOrderChoiceEvenArgs.SalesOrderResponseType.Ok, sResults))
        Me.Close()

    End Sub

    ''' <summary>
    ''' Sends the same Failed "CANCEL" response as the failure paths in Load, so subscribers cannot
    ''' tell a user cancel from a load failure.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent SelectionMade(Me, New SalesOrderChoiceEvenArgs(SalesOrderChoiceEvenArgs.SalesOrderResponseType.Failed, "CANCEL"))
        Me.Close()
    End Sub
End Class
