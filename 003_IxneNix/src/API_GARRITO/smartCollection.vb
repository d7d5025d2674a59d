' Serializable shapes for a collection defined by a list of conditions, plus a list response
' wrapping such collections. Each condition holds integer codes for the criteria type and for
' and/or next to string forms of both, integer begin and end parenthesis fields, and both a text
' and a date criterion value. Nothing here evaluates the conditions or keeps the integer and
' string forms in step.
Namespace API_GARRITO
    <System.Serializable()> _
    Public Class smartCollectionCondition

        Public Property beginParenthesis As Integer

        Public Property criteriaType As Integer

        Public Property criteriaValue As String

        Public Property endParenthesis As Integer

        Public Property andOr As Integer

        Public Property criteriaTypeString As String

        Public Property andOrString As String

        ''' <summary>
        ''' DateTime, so it holds DateTime.MinValue when left unset.
        ''' </summary>
        Public Property criteriaValueDate As DateTime

    End Class

    <System.Serializable()> _
    Public Class smartCollection

        Public Property conditions As List(Of smartCollectionCondition)

        Public Property collectionId As Integer

        Public Property fromUserId As Integer

        Public Property fromCompanyId As Integer

        Public Property name As String

        Public Property parentId As Integer

    End Class

    <System.Serializable()> _
    Public Class smartCollectionListResponse

        Public Property value As List(Of smartCollection)

        Public Property errorMessage As String

        Public Property success As Boolean

    End Class


End Namespace
