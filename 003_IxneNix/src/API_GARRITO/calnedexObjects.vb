' Declares the serializable data shapes the API layer exchanges: file permission records for
' single users and groups, per-company default permissions, groups, preferences with mail and
' update settings, and users with their company options. Every envelope class pairs one payload
' property with errorMessage and success, so a reader should check success before trusting the
' payload. None of the classes holds logic, and every property is an auto-property. Lists and
' nested objects therefore stay Nothing, and numbers and flags stay zero or False, until a caller
' sets them.
Namespace API_GARRITO

  ''' <summary>
  ''' A new instance has success False and thumbnails Nothing, so an envelope that was never filled
  ''' reads as a failure with no list.
  ''' </summary>
  <System.Serializable> _
  Public Class listOfThumbnails
    Public Property thumbnails As List(Of thumbnail)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class stringResponse
    Public Property value As String
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class userFilePermission
    Public Property companyId As Integer
    Public Property userId As Integer
    Public Property fileId As Integer
    Public Property permissions As IxneNix.API_GARRITO.filePermission
  End Class

  <System.Serializable> _
  Public Class userFilePermissionResponse
    Public Property userPermissions As List(Of userFilePermission)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class groupFilePermission
    Public Property companyId As Integer
    Public Property groupId As Integer
    Public Property fileId As Integer
    Public Property permissions As IxneNix.API_GARRITO.filePermission
  End Class

  <System.Serializable> _
  Public Class groupFilePermissionResponse
    Public Property userPermissions As List(Of groupFilePermission)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class defaultUserFilePermission
    Public Property companyId As Integer
    Public Property userId As Integer
    Public Property permissions As IxneNix.API_GARRITO.filePermission
  End Class

  <System.Serializable> _
  Public Class userDefaultPermissionResponse
    Public Property defaultPermissions As List(Of defaultUserFilePermission)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class defaultGroupFilePermission
    Public Property companyId As Integer
    Public Property groupId As Integer
    Public Property permissions As IxneNix.API_GARRITO.filePermission
  End Class

  <System.Serializable> _
  Public Class groupDefaultPermissionResponse
    Public Property defaultPermissions As List(Of defaultGroupFilePermission)
    Public Property errorMessage As String
    Public Property success As Boolean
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
    ''' Occupation is kept in kilobytes as an Integer, so the largest value is 2,147,483,647 KB,
    ''' about 2 TiB.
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

  <System.Serializable> _
  Public Class publicLinkListResponse
    Public Property list As List(Of publicLink)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class


  <System.Serializable> _
  Public Class smtpConfig
    Public Property hostName As String
    Public Property userName As String
    Public Property password As String
    Public Property SSL As Boolean
  End Class

  <System.Serializable> _
  Public Class updateConfig
    Public Property automaticUpdateEnabled As Boolean
    Public Property updateHour As Integer
    Public Property updateMeridiem As String
  End Class


  <System.Serializable> _
  Public Class calnedexPreferencesValues
    Public Property ID_APIUrl As String
    Public Property ID_FormUrl As String
    Public Property ID_ApplicationCode As String
    Public Property keyColorHex As String
    Public Property mailConfig As IxneNix.API_GARRITO.smtpConfig
    Public Property update As updateConfig
    Public Property version As String
    Public Property passwordSHA As String
  End Class

  <System.Serializable> _
  Public Class preferencesResponse
    Public Property preferences As calnedexPreferencesValues
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class


  <System.Serializable> _
  Public Class UserCompanyPermissions
    Public Property canReadOthersDocuments As Boolean
    Public Property canUpload As Boolean
    Public Property canDelete As Boolean
    Public Property canModify As Boolean
    Public Property canAdministrate As Boolean
  End Class

  <System.Serializable> _
  Public Class companyUserOptions
    ''' <summary>
    ''' Both quota fields are kilobytes in an Integer. For example, a 5 GB cap is 5 × 1024 × 1024 =
    ''' 5,242,880 KB, well inside the Integer limit.
    ''' </summary>
    Public Property maxQuotaInKiloBytes As Integer
    Public Property currentQuotaInKBytes As Integer
    Public Property nickname As String
    Public Property permissions As UserCompanyPermissions
    ''' <summary>
    ''' These are the same record types that the default-permission envelopes carry, embedded here
    ''' for one user.
    ''' </summary>
    Public Property defaultFileUsersPermission As List(Of defaultUserFilePermission)
    Public Property defaultFileGroupsPermission As List(Of defaultGroupFilePermission)
    Public Property isMailbox As Boolean
  End Class


  <System.Serializable> _
  Public Class userWithOptions
    Public Property info As user
    Public Property options As companyUserOptions
  End Class

  <System.Serializable> _
  Public Class userResponse
    Public Property user As userWithOptions
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class nameValueResponse
    Public Property items As List(Of nameValuePair)
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

  <System.Serializable> _
  Public Class chunkUploadResponse
    ''' <summary>
    ''' Identifier returned for a chunked upload, alongside the usual errorMessage and success
    ''' fields.
    ''' </summary>
    Public Property upload_id As String
    Public Property errorMessage As String
    Public Property success As Boolean
  End Class

End Namespace
