' Plain holder for one histogram interval: real and apparent lower and upper bounds plus a member
' count. Every property stores its value as given, and nothing relates the real bounds to the
' apparent ones or keeps a minimum below its maximum.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class HistogramInterval
    Private dRealMin As Decimal
    Private dRealMax As Decimal
    Private dApparentMin As Decimal
    Private dApparentMax As Decimal
    ''' <summary>
    ''' Starts at zero like the Decimal bounds; Members accepts any value, negatives included.
    ''' </summary>
    Private iMembers As Integer
    Public Property Members() As Integer
        Get
            Return iMembers
        End Get
        Set(ByVal Value As Integer)
            iMembers = Value
        End Set
    End Property
    Public Property RealMin() As Decimal
        Get
            Return dRealMin
        End Get
        Set(ByVal Value As Decimal)
            dRealMin = Value
        End Set
    End Property
    Public Property RealMax() As Decimal
        Get
            Return dRealMax
        End Get
        Set(ByVal Value As Decimal)
            dRealMax = Value
        End Set
    End Property
    Public Property ApparentMin() As Decimal
        Get
            Return dApparentMin
        End Get
        Set(ByVal Value As Decimal)
            dApparentMin = Value
        End Set
    End Property
    Public Property ApparentMax() As Decimal
        Get
            Return dApparentMax
        End Get
        Set(ByVal Value As Decimal)
            dApparentMax = Value
        End Set
    End Property
End Class
