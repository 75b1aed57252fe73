' Exception type with no members of its own; each constructor forwards to the matching Exception
' constructor, including the one used for deserialization.
Namespace Util.Ini
<Serializable()>
Public Class ArchivoIniException
    Inherits Exception
    Public Sub New()
        MyBase.New
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(innerException As Exception)
        ' Passing Nothing as the message lets Exception supply its default message text.
        MyBase.New(Nothing, innerException)
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub


    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo,
                    context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

    End Sub

End Class
End Namespace
