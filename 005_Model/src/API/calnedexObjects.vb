' Copies of the document server's objects of 003_IxneNix (API_GARRITO) that Model's API calls read.
Namespace API

    <Serializable()>
    Public Class filePermission
        Property canView As Boolean

        Property canModify As Boolean

        Property canDelete As Boolean
    End Class

    <Serializable()>
    Public Class idAndUserId
        Property objectId As String

        Property userId As String
    End Class

    <Serializable()>
    Public Class gdFileInfo
        Property fileId As Integer

        Property fromCompanyId As Integer

        Property ownerMail As String

        Property name As String

        ''' <summary>
        ''' Tags are fifteen separate slots rather than a list, and any of them may be Nothing.
        ''' </summary>
        Property tag1 As String

        Property tag2 As String

        Property tag3 As String

        Property tag4 As String

        Property tag5 As String

        Property tag6 As String

        Property tag7 As String

        Property tag8 As String

        Property tag9 As String

        Property tag10 As String

        Property tag11 As String

        Property tag12 As String

        Property tag13 As String

        Property tag14 As String

        Property tag15 As String

        Property dateAdded As Date

        ''' <summary>
        ''' Integer caps this at 2,147,483,647 bytes, about 2 GiB.
        ''' </summary>
        Property sizeInBytes As Integer

        Property hasVersions As Boolean

        ''' <summary>
        ''' An Integer that is never set reads as 0, so 0 cannot be told apart from a missing value.
        ''' </summary>
        Property versionOfFileId As Integer

        Property SHA As String

        Property RMean As Integer

        Property GMean As Integer

        Property BMean As Integer

        Property inTrash As Boolean

        ''' <summary>
        ''' Date is a value type, so an unset date holds Date.MinValue and never Nothing. Test
        ''' against Date.MinValue instead.
        ''' </summary>
        Property dateDeleted As Date

        Property exists As Boolean

        Property effectivePermission As filePermission

        ''' <summary>
        ''' The list properties have no initializer, so they stay Nothing until assigned. Guard them
        ''' before iterating.
        ''' </summary>
        Property publicLinks As List(Of idAndUserId)

        Property alerts As List(Of idAndUserId)
    End Class

    <Serializable()>
    Public Class PLLocation
        Property ip As String

        Property country_code As String

        Property country_name As String

        Property region_code As String

        Property region_name As String

        Property city As String

        Property zip_code As String

        Property time_zone As String

        ''' <summary>
        ''' Coordinates are kept as strings. Callers must parse them and handle an empty or Nothing
        ''' value.
        ''' </summary>
        Property latitude As String

        Property longitude As String

        Property metro_code As String
    End Class

    <Serializable()>
    Public Class report_publicLink_clientRow
        Property rowId As Integer

        Property linkId As String

        Property actionType As String

        Property userMail As String

        Property companyId As Integer

        Property dateOfRecord As Date

        Property location As PLLocation

        Property description As String
    End Class

    <Serializable()>
    Public Class reportFileRow
        Property rowId As Integer

        Property otherInfo As String

        Property fileName As String

        Property actionType As String

        Property userMail As String

        Property companyId As Integer

        Property dateOfRecord As Date

        Property description As String
    End Class

  <System.Serializable> _
  Public Class listOfThumbnails
    ''' <summary>
    ''' List properties start as Nothing because no class here creates its lists. Check for Nothing
    ''' before looping over them.
    ''' </summary>
    Public Property thumbnails As List(Of thumbnail)
    Public Property errorMessage As String
    ''' <summary>
    ''' A Boolean starts False, so a reply that never sets success counts as a failure.
    ''' </summary>
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class stringResponse
    Public Property value As String
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class defaultUserFilePermission
    Public Property companyId As Integer
    Public Property userId As Integer
    Public Property permissions As filePermission
  End Class

  <System.Serializable> _
  Public Class defaultGroupFilePermission
    Public Property companyId As Integer
    Public Property groupId As Integer
    Public Property permissions As filePermission
  End Class

  <System.Serializable> _
  Public Class groupsOptions
    Public Property dummyOption As String
  End Class

  <System.Serializable> _
  Public Class group
    Public Property fromCompanyId As Integer
    Public Property idGroup As Integer
    Public Property name As String
    Public Property description As String
    Public Property memberIds As List(Of Integer)
    ''' <summary>
    ''' Integer tops out at 2,147,483,647 KB, about 2 TiB. A larger occupation does not fit in this
    ''' property.
    ''' </summary>
    Public Property groupOccupationInKBytes As Integer
    Public Property options As groupsOptions
  End Class

  <System.Serializable> _
  Public Class groupListResponse
    Public Property groups As List(Of group)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

    <System.Serializable()> _
    Public Class thumbnail

        ''' <summary>
        ''' This is Base64 text, so it takes four characters per three bytes of image data.
        ''' </summary>
        Public Property base64thumbnail As String

        Public Property fileSha As String

    End Class

    <Serializable()>
    Public Class documentType
        Property id As Integer

        Property fromCompanyId As Integer

        Property name As String

        Property fieldsArrayJSON As String

        Property templateDocumentId As Integer
    End Class

End Namespace
