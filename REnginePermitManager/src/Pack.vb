''' <summary>
''' Holds one licensed pack's record: identity, name and version, install, activation and extension
''' values, the activated, extended, void and starter flags, and an insert count. Dates, extended
''' days, version and the essential marker are all stored as strings rather than typed values, so
''' whoever reads them must convert them. LicenseUtils uses these records through the license's
''' PackList. GetPackVersionFromLicenseFile finds a pack by a case-insensitive name match and
''' converts PackVersion to a Double. IsValidInstallation refuses to run as soon as the essential
''' pack's IsVoid is True.
''' </summary>
Public Class Pack

#Region "Declarations"
    Private _id As String
    Private _dateOfInstall As String
    Private _dateOfActivation As String
    Private _isActivated As Boolean
    Private _isExtendedMode As Boolean
    ''' <summary>
    ''' Declared as String, yet the constructor assigns the number 0, so implicit conversion stores
    ''' the text "0".
    ''' </summary>
    Private _extendedDays As String
    Private _isVoid As Boolean
    Private _numberOfInserts As Integer
    Private _name As String
    ''' <summary>
    ''' Kept as a String, not a Boolean, so it can also be Nothing, which is what the constructor
    ''' leaves in it.
    ''' </summary>
    Private _isEssential As String
    Private _extendedDate As String
    ''' <summary>
    ''' GetPackVersionFromLicenseFile converts this text to Double when it reads it. A non-numeric
    ''' value makes that conversion throw, and the exception is logged there, giving 0.
    ''' </summary>
    Private _version As String
    Private _isStarterPack As Boolean
#End Region

#Region "Properties"

    Public Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property
    Public Property PackName() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property DateOfInstall() As String
        Get
            Return _dateOfInstall
        End Get
        Set(ByVal value As String)
            _dateOfInstall = value
        End Set
    End Property

    Public Property DateOfActivation() As String
        Get
            Return _dateOfActivation
        End Get
        Set(ByVal value As String)
            _dateOfActivation = value
        End Set
    End Property

    Public Property Activated() As Boolean
        Get
            Return _isActivated
        End Get
        Set(ByVal value As Boolean)
            _isActivated = value
        End Set
    End Property

    Public Property ExtendedMode() As Boolean
        Get
            Return _isExtendedMode
        End Get
        Set(ByVal value As Boolean)
            _isExtendedMode = value
        End Set
    End Property

    ''' <summary>
    ''' When this is True on the essential pack, IsValidInstallation returns False before any
    ''' registry check runs.
    ''' </summary>
    Public Property IsVoid() As Boolean
        Get
            Return _isVoid
        End Get
        Set(ByVal value As Boolean)
            _isVoid = value
        End Set
    End Property

    Public Property ExtendedDays() As String
        Get
            Return _extendedDays
        End Get
        Set(ByVal value As String)
            _extendedDays = value
        End Set
    End Property

    Public Property NumInserts() As Integer
        Get
            Return _numberOfInserts
        End Get
        Set(ByVal value As Integer)
            _numberOfInserts = value
        End Set
    End Property

    Public Property IsEssential() As String
        Get
            Return _isEssential
        End Get
        Set(ByVal value As String)
            _isEssential = value
        End Set
    End Property

    Public Property ExtendedDate() As String
        Get
            Return _extendedDate
        End Get
        Set(ByVal value As String)
            _extendedDate = value
        End Set
    End Property

    Public Property PackVersion() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property IsStarterPack() As Boolean
        Get
            Return _isStarterPack
        End Get
        Set(ByVal value As Boolean)
            _isStarterPack = value
        End Set
    End Property


#End Region

#Region "constructor"
    ''' <summary>
    ''' Sets the flags to False, the insert count to 0 and most strings to Nothing. The constructor
    ''' never assigns _name, _extendedDate or _version, so they keep their default value Nothing.
    ''' </summary>
    Public Sub New()
        _id = Nothing
        _id = Nothing
        _dateOfInstall = Nothing
        _dateOfActivation = Nothing
        _isActivated = False
        _isExtendedMode = False
        ' The Integer 0 is stored as the String "0" through implicit conversion.
        _extendedDays = 0
        _isVoid = False
        _numberOfInserts = 0
        _isEssential = Nothing
        _isStarterPack = False


    End Sub
#End Region


End Class
