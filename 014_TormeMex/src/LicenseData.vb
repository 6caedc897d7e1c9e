' Carries the fields read from one license record as read-only properties, plus an optional
' GraceData that the InGrace property consults. Also declares the license type and feature-flag
' enumerations. SecurityManager.GetLicenseInfo builds these objects and sets GraceInfo after the
' constructor has run.
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports AlveZa
Imports System.Management

Partial Public Class SecurityManager
	Public Class LicenseData
        Dim lType As LicenseTypes = LicenseTypes.LimitedFunctionality
		Dim lLevel As Integer = 0
        Dim lOtherInfo As String = ""
        Dim lPLCMac As String = ""

        Dim lSerialID As String = ""
        Dim lDescript As String = ""

        Public ReadOnly Property Type As LicenseTypes
            Get
                Return lType
            End Get
        End Property

		Public ReadOnly Property Level As Integer
			Get
				Return lLevel
			End Get
		End Property

		Public ReadOnly Property OtherInfo1 As String
			Get
				Return lOtherInfo
			End Get
		End Property

        Public ReadOnly Property PLC_MAC As String
            Get
                Return lPLCMac
            End Get
        End Property

        Public ReadOnly Property SerialID As String
            Get
                Return lSerialID
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return lDescript
            End Get
        End Property

		''' <summary>
		''' With no GraceInfo attached, the license counts as out of grace. GetLicenseInfo leaves
		''' GraceInfo as Nothing when the backup grace file gives no Grace row.
		''' </summary>
		Public ReadOnly Property InGrace As Boolean
			Get
				If Me.GraceInfo Is Nothing Then
					Return False
				End If

				Return Me.GraceInfo.InGrace()
			End Get
		End Property

        ''' <summary>
        ''' Public and writable so that the loader can attach the grace windows after construction.
        ''' </summary>
        Public GraceInfo As GraceData = Nothing

        Public Sub New(serial As String, desc As String, type As LicenseTypes, level As Integer, otherinfo1 As String, plcmac As String)
            Me.lSerialID = serial
            Me.lDescript = desc
            Me.lType = type
            Me.lLevel = level
            Me.lOtherInfo = otherinfo1
            Me.lPLCMac = plcmac
        End Sub
    End Class

#Region "Licensing"

        ''' <summary>
        ''' GetLicenseInfo returns FailureAccessing when the license file exists but cannot be
        ''' opened or decrypted. It returns LimitedFunctionality when the file is missing or its
        ''' License row cannot be read.
        ''' </summary>
        Public Enum LicenseTypes
            FailureAccessing = -2
            SuperLicense = -1
            LimitedFunctionality = 0
            BeltaDorEngine = 1
            DrameLix = 2
        End Enum


        ''' <summary>
        ''' The values are distinct powers of two, so they combine bitwise. For example, Printing Or
        ''' WatchDog gives 1 + 8 = 9, and 9 And Notification gives 0.
        ''' </summary>
        <Flags()>
        Public Enum DSELicenseFlags
            <Description("Printing")>
            Printing = 1
            <Description("Notification")>
            Notification = 2
            <Description("Key Component")>
            KeyComponent = 4
            <Description("Watch Dog")>
            WatchDog = 8
        End Enum


#End Region

End Class
