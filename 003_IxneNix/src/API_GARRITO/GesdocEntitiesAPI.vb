Namespace API_GARRITO
    ''' <summary>
    ''' Serializable applies to the whole object graph; every property type must be serializable as
    ''' well, or serialization throws at run time.
    ''' </summary>
    <Serializable()> _
    Public Class integerResponse
        ''' <summary>
        ''' value is always present, 0 by default, even when the call failed; check success before
        ''' using it.
        ''' </summary>
        Public Property value As Integer
        Public Property errorMessage As String
        ''' <summary>
        ''' True si la operación acaba siendo correcta
        ''' </summary>
        Public Property success As Boolean
    End Class
    <Serializable()> _
    Public Class ListOfIntegerResponse
        ''' <summary>
        ''' An unassigned list is Nothing, not empty, so test for Nothing before iterating.
        ''' </summary>
        Public Property value As List(Of Integer)
        Public Property errorMessage As String
        ''' <summary>
        ''' True si la operación acaba siendo correcta
        ''' </summary>
        Public Property success As Boolean
    End Class
    <Serializable()> _
    Public Class userListResponse
        Public Property users As List(Of userWithOptions)
        Public Property errorMessage As String
        ''' <summary>
        ''' True si la operación acaba siendo correcta
        ''' </summary>
        Public Property success As Boolean
    End Class
    <Serializable()> _
    Public Class otherContactInfo
        ''' <summary>
        ''' Left unset this is DateTime.MinValue, not Nothing.
        ''' </summary>
        Public Property creationDate As DateTime
    End Class
    <Serializable()> _
    Public Class contact
        Public Property contactId As Integer
        Public Property name As String
        Public Property email As String
        Public Property fromUserId As Integer
        Public Property fromCompanyId As Integer
        ''' <summary>
        ''' Esta propiedad no suele estar poblada porque es un campo pensado para ser utilizado por parte del propio cliente de WS
        ''' </summary>
        Public Property other As otherContactInfo
    End Class
    <Serializable()> _
    Public Class contactListResponse
        Public Property contacts As List(Of contact)
        Public Property errorMessage As String
        ''' <summary>
        ''' True si la operación acaba siendo correcta
        ''' </summary>
        Public Property success As Boolean
    End Class
    ''' <summary>
    ''' Nothing here limits mode to the values listed below; any other Integer is kept as received,
    ''' so callers must handle it.
    ''' </summary>
    <Serializable()> _
    Public Class companyLicence
        ' Define si es una licencia personal o colectiva.
        ' 0: modo remoto con control de licencias doblelicenciaremote.wsdl
        ' 1: modo remoto con licencia de empresa doblelicenciaremotedms.wsdl
        ' 2: modo personal autónoma 
        Public Property mode As Integer
        ' Fecha de expedición de la licencia
        Public Property licenceInstallationDate As Date
    End Class
    ''' <summary>
    ''' No es una clase que actualmente forme parte del modelo de datos de gestdoc, pero se ha creado para poder 
    ''' dejar en estructuras de datos api aquellas variables que tenga sentido almacenar en tabla en datos de un cliente
    ''' en un futuro
    ''' </summary>
    <Serializable()> _
    Public Class companyOptions
        ''' <summary>
        ''' Every flag defaults to False, so a new instance hides nothing and disallows encryption
        ''' until the service sets the values.
        ''' </summary>
        Public Property canEncrypt As Boolean
        Public Property fondoHidden As Boolean
        Public Property etboxHidden As Boolean
        Public Property alldocumentsHidden As Boolean
        Public Property mydocumentsHidden As Boolean
        Public Property alertsHidden As Boolean
        Public Property publiclinksHidden As Boolean
        Public Property trashHidden As Boolean
        Public Property collectionsHidden As Boolean
        Public Property usersHidden As Boolean
        Public Property mailboxesHidden As Boolean
        Public Property customLibrary1Hidden As Boolean
        Public Property customLibrary2Hidden As Boolean
        Public Property customLibrary3Hidden As Boolean
        Public Property customLibrary4Hidden As Boolean
        Public Property customLibrary5Hidden As Boolean
        Public Property customLibrary6Hidden As Boolean
        Public Property customLibrary7Hidden As Boolean
        Public Property customLibrary8Hidden As Boolean
        Public Property customLibrary9Hidden As Boolean
        Public Property customLibrary10Hidden As Boolean
    End Class
    <Serializable()> _
    Public Class company
        Public Property companyId As Integer
        Public Property name As String
        Public Property cif As String
        Public Property contactPerson As String
        Public Property phoneNumber As String
        ''' <summary>
        ''' As non-nullable Integers, a missing parent or administrator cannot be told apart from
        ''' the default 0 here.
        ''' </summary>
        Public Property parentCompanyId As Integer
        Public Property administratorUserId As Integer
        Public Property companyLicence As companyLicence
        ''' <summary>
        ''' Número máximo de usuarios
        ''' </summary>
        Public Property maximumUsers As Integer
        ''' <summary>
        ''' Número máximo de gigabytes disponible para almacenar ficheros
        ''' </summary>
        Public Property maximumQuotaInGigaBytes As Integer
        ''' <summary>
        ''' Número de kbytes realmente ocupados
        ''' </summary>
        Public Property currentQuotaInKBytes As Integer
        Public Property companyOptions As companyOptions
        ''' <summary>
        ''' Each of the four library lists is a separate property; changing libraryItems does not
        ''' reorder or refill the sorted lists, which must be set together.
        ''' </summary>
        Public Property libraryItems As List(Of libraryItem)
        ''' <summary>
        ''' Vector de biblioteca ordenado para lanzar una búsqueda de documentos
        ''' </summary>
        ''' <returns>List(Of libraryItem)</returns>
        Public Property libraryItemsSortedForSearch As List(Of libraryItem)

        ''' <summary>
        ''' Vector de biblioteca ordenado para visualizar un documento
        ''' </summary>
        ''' <returns>List(Of libraryItem)</returns>
        Public Property libraryItemsSortedForView As List(Of libraryItem)

        ''' <summary>
        ''' Vector de biblioteca ordenado para añadir un documento en el archivador
        ''' </summary>
        ''' <returns>List(Of libraryItem)</returns>
        Public Property libraryItemsSortedForAdd As List(Of libraryItem)
    End Class
    <Serializable()> _
    Public Class companyListResponse
        Public Property companies As List(Of company)
        Public Property errorMessage As String
        ''' <summary>
        ''' True si la operación acaba siendo correcta
        ''' </summary>
        Public Property success As Boolean
    End Class
    <Serializable()> _
    Public Class companyResponse
        ''' <summary>
        ''' Kept apart from company.companyOptions: as its summary says, this holds the main
        ''' company's options, which need not match the returned company's own.
        ''' </summary>
        Public Property company As company
        ''' <summary>
        ''' Muestra las opciones de empresa de las que goza la empresa principal
        ''' </summary>
        Public Property options As companyOptions
        Public Property errorMessage As String
        ''' <summary>
        ''' True si la operación acaba siendo correcta
        ''' </summary>
        Public Property success As Boolean
    End Class
End Namespace
