''' <summary>
''' Holds one assembly entry: its name, version, locale, public key token, processor architecture, a
''' force-install flag and an install status. GacManager creates one per entry in its XML list,
''' filling each text property from an attribute, or "NA" when the attribute is absent. It sets the
''' status to Unknown on load, then Install or UnInstall overwrite it with the outcome. Only the
''' name, architecture and force flag are read back when installing or uninstalling. Assigning
''' Nothing to the enum-typed status field gives that enum's zero value until the list loader sets
''' it.
''' </summary>
Public Class GACFile

#Region "Variables"
    Dim _assemblyName As String = Nothing
    Dim _version As String = Nothing
    Dim _locale As String = Nothing
    Dim _publickeytoken As String = Nothing
    Dim _result As InstallStatus = Nothing
    Dim _forceInstall As Boolean = False
    Dim _procArchitecture As String
#End Region

#Region "Properties"
    Public Property Assembly() As String
        Get
            Return _assemblyName
        End Get
        Set(ByVal value As String)
            _assemblyName = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _version
        End Get
        Set(ByVal value As String)
            _version = value
        End Set
    End Property

    Public Property Locale() As String
        Get
            Return _locale
        End Get
        Set(ByVal value As String)
            _locale = value
        End Set
    End Property

    Public Property Publickeytoken() As String
        Get
            Return _publickeytoken
        End Get
        Set(ByVal value As String)
            _publickeytoken = value
        End Set
    End Property


    Public Property GACStatus() As InstallStatus
        Get
            Return _result
        End Get
        Set(ByVal value As InstallStatus)
            _result = value
        End Set
    End Property

    Public Property ForceInstall() As Boolean
        Get
            Return _forceInstall
        End Get
        Set(ByVal value As Boolean)
            _forceInstall = value
        End Set
    End Property

    Public Property Architecture() As String
        Get
            Return _procArchitecture
        End Get
        Set(ByVal value As String)
            _procArchitecture = value
        End Set
    End Property

#End Region

End Class
