Imports System.Reflection
Imports System.Runtime.Serialization

Namespace Global.DataservSerialization
    ''' <summary>
    ''' Binds serialized type names to the types loaded here, so data written by another build or
    ''' assembly name of the same classes still deserializes.
    ''' </summary>
    Public NotInheritable Class DataservSerialBinder
        Inherits SerializationBinder

        Private Shared oInstance As DataservSerialBinder = Nothing

        Public Shared Function GetInstance() As DataservSerialBinder
            If oInstance Is Nothing Then oInstance = New DataservSerialBinder
            Return oInstance
        End Function

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim t As Type = Nothing
            Try
                t = Type.GetType(typeName & ", " & assemblyName)
            Catch ex As Exception
            End Try
            If t Is Nothing Then
                For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    t = asm.GetType(typeName)
                    If t IsNot Nothing Then Exit For
                Next
            End If
            Return t
        End Function
    End Class
End Namespace
