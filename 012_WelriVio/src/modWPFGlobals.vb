' Shared helpers: one fetches a DataSet from the engine through a command URL, and the other two
' convert images between GDI+ Bitmap and WPF BitmapSource.
Option Explicit On

Imports AlveZa
Imports System.IO
Imports System.Windows.Media.Imaging
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Interop
Module modWPFGlobals

    ''' <summary>
    ''' Returns the decoded DataSet. After showing a message it returns Nothing instead, when the
    ''' engine reports a status other than 1 or when any step throws, so callers must check for
    ''' Nothing.
    ''' </summary>
    Function GetTableDataFromDataservEngine(myGetDataCommand As String) As DataSet
        Dim retVal As DataSet
        Dim myData As New DataSet
        retVal = Nothing
        myData.ReadXmlSchema(New StringReader("<?xml version=""1.0"" encoding=""utf-8""?><xs:schema attributeFormDefault=""unqualified"" elementFormDefault=""qualified"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"">  <xs:element name=""DataServ_Response"">    <xs:complexType>      <xs:sequence>        <xs:element name=""Response"">          <xs:complexType>            <xs:sequence>              <xs:element name=""OriginalRequest"" type=""xs:string"" />              <xs:element name=""RequestGUID"" type=""xs:string"" />              <xs:element name=""ResponseStatus"" type=""xs:int"" />              <xs:element name=""ObjectClass"" type=""xs:string"" nillable=""true"" />              <xs:element name=""ObjectVersion"" type=""xs:decimal"" nillable=""true"" />              <xs:element name=""ObjectData"" type=""xs:string"" />              <xs:element name=""ObjectCompressed"" type=""xs:boolean"" />            </xs:sequence>          </xs:complexType>        </xs:element>      </xs:sequence>    </xs:complexType>  </xs:element></xs:schema>"))
        Try
            myData.ReadBeltadorEngineXML(myGetDataCommand)
            If myData.Tables("Response").Rows(0).Item("ResponseStatus") = 1 Then
                ' ObjectCompressed picks the decoder for ObjectData, compressed Base64 or plain
                ' Base64, and the result is cast to DataSet.
                If CBool(myData.Tables("Response").Rows(0).Item("ObjectCompressed")) Then
                    retVal = CType(Global.AlveZa.Global.Functions.DeserializeCompressedObjectFromBase64(CStr(myData.Tables("Response").Rows(0).Item("ObjectData"))), DataSet)
                Else
                    retVal = CType(Global.AlveZa.Global.Functions.DeserializeFromBase64(CStr(myData.Tables("Response").Rows(0).Item("ObjectData"))), DataSet)
                End If
            Else
                MsgBox("Failed to get Data from Dataserv Engine: '" & myData.Tables("Response").Rows(0).Item("ObjectData") & "'", MsgBoxStyle.Exclamation, "Failed to Load Data")
            End If
        Catch ex As Exception
            MsgBox("Failed to get Data from Dataserv Engine." & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "Failed to Load Data")
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' gdi32 DeleteObject frees a GDI object handle such as the one GetHbitmap returns.
    ''' </summary>
    Private Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean

    Function ConvertBitmapToBitmapSource(ByVal bmp As System.Drawing.Bitmap) As BitmapSource
        ' GetHbitmap creates a GDI handle that the garbage collector doesn't free, so Finally
        ' deletes it after the conversion, also when the conversion throws.
        Dim hBitmap As IntPtr = bmp.GetHbitmap()
        Try
            Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
        Finally
            DeleteObject(hBitmap)
        End Try
    End Function

    ''' <summary>
    ''' Round-trips through an in-memory BMP: the WPF encoder writes the image and GDI+ decodes it.
    ''' </summary>
    Function ConvertBitmapSourceToBitmap(ByVal bitmapsource As BitmapSource) As System.Drawing.Bitmap
        Dim bmp As System.Drawing.Bitmap
        Using ms As New MemoryStream()
            Dim encoder As New BmpBitmapEncoder()
            encoder.Frames.Add(BitmapFrame.Create(bitmapsource))
            encoder.Save(ms)
            Using bmpDecoded As New System.Drawing.Bitmap(ms)
                ' A GDI+ Bitmap read from a stream needs that stream for its whole lifetime, so it
                ' is copied into a new Bitmap, and then the stream and the decoded image can both
                ' be disposed.
                bmp = New System.Drawing.Bitmap(bmpDecoded)
            End Using
        End Using
        Return bmp
    End Function
End Module
