''' <summary>
''' Holds the program's configuration and status as shared fields behind plain shared properties, so
''' every caller reads and writes one process-wide copy without creating an instance. No setter
''' checks or changes its value; each simply stores it. frmSFMRestore builds file paths from
''' ApplicationPath, ExecutableFileName and LinkName. It reads Durum to decide whether to exit, and
''' resets Version to 0 after wiping the installation. Apart from the initialized flags, strings
''' start as Nothing and integers as 0 until a caller assigns them.
''' </summary>
Public Class Project
    ''' <summary>
    ''' AutoUpdate and DefaultPath start True, while Durum and Updating start False.
    ''' </summary>
    Private Shared fAutoUpdate As Boolean = True
    Private Shared fDefaultPath As Boolean = True
    ''' <summary>
    ''' frmSFMRestore appends ".exe" to this value, so it holds the name without an extension;
    ''' "Prog" becomes "Prog.exe".
    ''' </summary>
    Private Shared fExecutableFileName As String
    Private Shared fDosyaAdi As String
    ''' <summary>
    ''' Used as the desktop shortcut name, with ".lnk" appended when the shortcut is deleted or
    ''' recreated.
    ''' </summary>
    Private Shared fLinkName As String
    ''' <summary>
    ''' Folder holding the executable; a full path is this folder, a backslash, then the file name,
    ''' and frmSFMRestore.RemoveAll deletes this folder recursively.
    ''' </summary>
    Private Shared fApplicationPath As String
    Private Shared fDefaultConfigFile As String
    Private Shared fDosyaYolu As String
    Private Shared fCheckInterval As Integer
    Private Shared fRemoteConfigUri As String
    Private Shared fSecurityToken As String
    Private Shared fBaseUri As String
    Private Shared fPayload As String
    ''' <summary>
    ''' Set back to 0 by frmSFMRestore.RemoveAll once every installed folder has been deleted.
    ''' </summary>
    Private Shared fVersion As Integer
    ''' <summary>
    ''' Read by frmSFMRestore on load and after a reinstall attempt; when True the form exits the
    ''' program instead of staying open.
    ''' </summary>
    Private Shared fDurum As Boolean = False
    Private Shared fUpdating As Boolean = False

    Public Shared Property AutoUpdate() As Boolean
        Get
            Return fAutoUpdate
        End Get
        Set(ByVal value As Boolean)
            fAutoUpdate = value
        End Set
    End Property

    Public Shared Property DefaultPath() As Boolean
        Get
            Return fDefaultPath
        End Get
        Set(ByVal value As Boolean)
            fDefaultPath = value
        End Set
    End Property
    Public Shared Property ExecutableFileName() As String
        Get
            Return fExecutableFileName
        End Get
        Set(ByVal value As String)
            fExecutableFileName = value
        End Set
    End Property
    Public Shared Property DosyaAdi() As String
        Get
            Return fDosyaAdi
        End Get
        Set(ByVal value As String)
            fDosyaAdi = value
        End Set
    End Property

    Public Shared Property LinkName() As String
        Get
            Return fLinkName
        End Get
        Set(ByVal value As String)
            fLinkName = value
        End Set
    End Property

    Public Shared Property ApplicationPath() As String
        Get
            Return fApplicationPath
        End Get
        Set(ByVal value As String)
            fApplicationPath = value
        End Set
    End Property
    Public Shared Property DefaultConfigFile() As String
        Get
            Return fDefaultConfigFile
        End Get
        Set(ByVal value As String)
            fDefaultConfigFile = value
        End Set
    End Property

    Public Shared Property DosyaYolu() As String
        Get
            Return fDosyaYolu
        End Get
        Set(ByVal value As String)
            fDosyaYolu = value
        End Set
    End Property
    Public Shared Property CheckInterval() As Integer
        Get
            Return fCheckInterval
        End Get
        Set(ByVal value As Integer)
            fCheckInterval = value
        End Set
    End Property

    Public Shared Property RemoteConfigUri() As String
        Get
            Return fRemoteConfigUri
        End Get
        Set(ByVal value As String)
            fRemoteConfigUri = value
        End Set
    End Property

    Public Shared Property SecurityToken() As String
        Get
            Return fSecurityToken
        End Get
        Set(ByVal value As String)
            fSecurityToken = value
        End Set
    End Property

    Public Shared Property BaseUri() As String
        Get
            Return fBaseUri
        End Get
        Set(ByVal value As String)
            fBaseUri = value
        End Set
    End Property

    Public Shared Property Payload() As String
        Get
            Return fPayload
        End Get
        Set(ByVal value As String)
            fPayload = value
        End Set
    End Property

    Public Shared Property Version() As Integer
        Get
            Return fVersion
        End Get
        Set(ByVal value As Integer)
            fVersion = value
        End Set
    End Property

    Public Shared Property Durum() As Boolean
        Get
            Return fDurum
        End Get
        Set(ByVal value As Boolean)
            fDurum = value
        End Set
    End Property

    Public Shared Property Updating() As Boolean
        Get
            Return fUpdating
        End Get
        Set(ByVal value As Boolean)
            fUpdating = value
        End Set
    End Property


End Class
