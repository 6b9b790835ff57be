Namespace My

    ''' <summary>
    ''' The options that frmConfigOptions edits and saves (user-scoped), and the RSA public key, as XML, that
    ''' classEncryptor encrypts to (application-scoped).
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property editBeforeSave() As Boolean
            Get
                Return CType(Me("editBeforeSave"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("editBeforeSave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property saveIncomplete() As Boolean
            Get
                Return CType(Me("saveIncomplete"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("saveIncomplete") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property warnBeforeSave() As Boolean
            Get
                Return CType(Me("warnBeforeSave"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("warnBeforeSave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property dispLocNames() As Boolean
            Get
                Return CType(Me("dispLocNames"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("dispLocNames") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property autoTab() As Boolean
            Get
                Return CType(Me("autoTab"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("autoTab") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property isBranch() As Boolean
            Get
                Return CType(Me("isBranch"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("isBranch") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property branchPrefix() As String
            Get
                Return CType(Me("branchPrefix"), String)
            End Get
            Set(ByVal value As String)
                Me("branchPrefix") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("NP")> _
        Public Property autoBack() As String
            Get
                Return CType(Me("autoBack"), String)
            End Get
            Set(ByVal value As String)
                Me("autoBack") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("ALWAYS")> _
        Public Property backFreq() As String
            Get
                Return CType(Me("backFreq"), String)
            End Get
            Set(ByVal value As String)
                Me("backFreq") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("5")> _
        Public Property backRet() As Integer
            Get
                Return CType(Me("backRet"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("backRet") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("data/")> _
        Public Property DataDir() As String
            Get
                Return CType(Me("DataDir"), String)
            End Get
            Set(ByVal value As String)
                Me("DataDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SubmissionDir() As String
            Get
                Return CType(Me("SubmissionDir"), String)
            End Get
            Set(ByVal value As String)
                Me("SubmissionDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("census/")> _
        Public Property CensusDir() As String
            Get
                Return CType(Me("CensusDir"), String)
            End Get
            Set(ByVal value As String)
                Me("CensusDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Autoback/")> _
        Public Property AutoBackDir() As String
            Get
                Return CType(Me("AutoBackDir"), String)
            End Get
            Set(ByVal value As String)
                Me("AutoBackDir") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ImExDir() As String
            Get
                Return CType(Me("ImExDir"), String)
            End Get
            Set(ByVal value As String)
                Me("ImExDir") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("<RSAKeyValue><Modulus>t8w8veBgtGA+vJ+VIo6FeCI0X6Wkgxe2ZbhRCiUApadbUHLZq7Na6W5nbR7sPQGFCc94vSsvIM2QYO3Kwez0knhwodWb2QM8myy+wiQwJaX46K3OoPtj23jSgDalU7GB2lFTcNmXZVRnzJ/rcTKV7ttzlOyClHMQyuuYixuhLhzAspZlMUkFkvfKyVXhljcXLu0mSJWJ8uBCCGgDCjyCWAj6w8mbYXrUfkCA1J9izlaDXBX7NZwuVxnvY0G4NJKDkz6W/usMl1ftsAX0ftUh8NDuCzHRE+HceTMTinFvGz6v2YwetikiO9ujYq8ueo3hce15ClHMN+GaP3ipaOGksw==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>")> _
        Public ReadOnly Property PublicKey() As String
            Get
                Return CType(Me("PublicKey"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.COMMON.My.MySettings
            Get
                Return Global.COMMON.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
