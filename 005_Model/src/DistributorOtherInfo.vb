Imports System.Runtime.Serialization

''' <summary>
''' Instance of data to be stored on Distributors table
''' </summary>
''' <remarks></remarks>
<DataContract(), Serializable()> _
Public Class DistributorOtherInfo
    ''' <summary>
    ''' Contents of the single serialized column "other". addDistributor substitutes an empty
    ''' instance when Nothing is passed, so stored rows carry a value.
    ''' </summary>
    Private _dummyDistributorOtherInfo As String
    ''' <summary>
    ''' Dummy propiety
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property dummyDistributorOtherInfo As String
        Get
            Return _dummyDistributorOtherInfo
        End Get
        Set(value As String)
            _dummyDistributorOtherInfo = value
        End Set
    End Property
End Class
