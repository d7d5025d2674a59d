' Response contract for a chunked upload step that returns the upload_id string with the usual
' success flag and error message.
Imports System.Runtime.Serialization

Namespace API
    <Serializable()>
    <DataContract(Name:="chunkUploadResponse")>
    Public Class chunkUploadResponse
        <DataMember(name:="upload_id")>
        Public Property upload_id As String

        <DataMember(name:="errorMessage")>
        Public Property errorMessage As String

        <DataMember(name:="success")>
        Public Property success As Boolean


    End Class
End Namespace
