' Declares paste and alignment enumerations plus delegate signatures whose handlers receive one
' DisplayObject or a list of them.
Imports TorveTro
Imports BeltadorTag
Imports BeltadorData
Imports TormeMex
Imports BeltadorLog
Imports BeltadorGlobal
Imports CytaLio
Imports BeltadorLookup
Imports FontAwesome.Sharp
Imports Newtonsoft.Json
Imports System.Net.Http
Imports MeldeNor
Imports TelraNix
Imports CalveVel
Imports BeltadorMessaging
Imports System.Security.Cryptography

Partial Public Class ControlHandler

    ''' <summary>
    ''' Cut is zero, so an unassigned PasteStyle reads as Cut.
    ''' </summary>
    Private Enum PasteStyle
        Cut = 0
        Copy = 1
    End Enum

    ''' <summary>
    ''' Values are distinct powers of two, so Top Or Left gives 3 and each side stays testable with
    ''' And.
    ''' </summary>
    Public Enum AlignOptions
        Top = 1
        Left = 2
        Right = 4
        Bottom = 8
    End Enum

    Public Delegate Sub DeleteControlEventHandler(sender As DisplayObject)
    Public Delegate Sub CopyDataControlEventHandler(sender As DisplayObject)
    Public Delegate Sub AddDataControlEventHandler(sender As DisplayObject)
    Public Delegate Sub DropMigratingControlEventHandler(sender As DisplayObject)

    Public Delegate Sub CaptureListChangedEventHandler(ByVal sender As Object, ByVal e As List(Of DisplayObject))

End Class
