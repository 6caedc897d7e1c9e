' Holds two date windows that decide whether a license is still in its grace period, and checks
' them against the current clock. SecurityManager.GetLicenseInfo builds one with the license
' window at Date.MinValue and the backup window taken from the stored GraceStart and GraceEnd, so
' the backup window is the one that decides.
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports AlveZa
Imports System.Management

Partial Public Class SecurityManager
	Public Class GraceData
		Private LGraceStart As Date
		Private LGraceEnd As Date

		Private BGraceStart As Date
		Private BGraceEnd As Date

        Public Sub New(LicenseStart As Date, LicenseEnd As Date, BackupStart As Date, BackupEnd As Date)
            LGraceStart = LicenseStart
            LGraceEnd = LicenseEnd
            BGraceStart = BackupStart
            BGraceEnd = BackupEnd
        End Sub

        Public Function GetBackupGraceEnd() As Date
            Return BGraceEnd
        End Function

        ''' <summary>
        ''' Both bounds are inclusive. A license date equal to Nothing, which for Date is
        ''' Date.MinValue, selects the backup window. Otherwise the two windows must match exactly,
        ''' or the result is False. For example, a window created now that ends seven days later
        ''' stays True until that end has passed.
        ''' </summary>
        Public Function InGrace() As Boolean
            Dim nowTime As Date = Now()
            Dim bReturn As Boolean = True

            If LGraceStart = Nothing OrElse LGraceEnd = Nothing Then
                If nowTime < BGraceStart Then
                    bReturn = False
                ElseIf nowTime > BGraceEnd Then
                    bReturn = False
                End If
            ElseIf LGraceStart = BGraceStart AndAlso LGraceEnd = BGraceEnd Then
                If nowTime < LGraceStart Then
                    bReturn = False
                ElseIf nowTime > LGraceEnd Then
                    bReturn = False
                End If
            Else
                bReturn = False
            End If

            Return bReturn
        End Function

    End Class
End Class
