' Sets up this application's licensing on the Licenses base class. The constructor registers a
' trial default product and three products keyed by integer codes, each a bundle of named
' features. StartupApp, run after construction, either fills in a license-type switch for
' registered users or starts the trial subscription. The shortcut properties read the "Registered"
' switch and the "TrialPeriod" expiry.
Imports JALVETOR.Dispensation

Public Class AppLicenses
    Inherits Licenses

#Region " Application-specific Constants "

    Public Const MyAppCode As Integer = &H9E9A
    Public Const MyAppName As String = "Galleria"
    Public Const MyAppKey As String = "Galleria"
    Public Const MyAppSalt As String = "<APP_SALT>"

    ''' <summary>
    ''' These codes go into the Products below, so PersonalLicenseCode selects the "Personal
    ''' License" bundle and ResetCode selects the reset command.
    ''' </summary>
    Public Const PersonalLicenseCode As Integer = 1
    Public Const CorporateLicenseCode As Integer = 2
    Public Const ResetCode As Integer = 3

#End Region

#Region " Constructor "
    Public Sub New()
        MyBase.New(MyAppCode, MyAppName, MyAppKey, MyAppSalt)

        'Trial Mode 
        '---------------------------------------------------------------------
        Dim _PTrial As New Product("Default")
        _PTrial.Features.Add(New FeatureSwitch(Me, "Registered"))
        ' The default product's subscription has 30 as its length argument; it is activated only
        ' in StartupApp's unregistered branch.
        _PTrial.Features.Add(New FeatureSubscription(Me, "TrialPeriod", 30))
        DefaultProduct = _PTrial

        'Personal License
        '---------------------------------------------------------------------
        Dim _PLicense As New Product("Personal License", PersonalLicenseCode, 1)
        _PLicense.Features.Add(New FeatureSwitch(Me, "Registered", True))
        _PLicense.Features.Add(New FeatureSwitch(Me, "PersonalLicense", True))

        ProductsAvailable.Add(_PLicense)

        'Corporate License
        '---------------------------------------------------------------------
        Dim _CLicense As New Product("Corporate License", CorporateLicenseCode, 1)
        _CLicense.Features.Add(New FeatureSwitch(Me, "Registered", True))
        _CLicense.Features.Add(New FeatureSwitch(Me, "CorporateLicense", True))

        ProductsAvailable.Add(_CLicense)

        'Reset Command
        '---------------------------------------------------------------------
        Dim _PReset As New Product("Reset", ResetCode, 1)
        _PReset.Features.Add(New FeatureCommand(Me, "Reset"))

        ProductsAvailable.Add(_PReset)

    End Sub
#End Region

    Public Sub StartupApp()

        If IsRegistered Then
            ' A registration without either type switch defaults to personal, so afterwards at
            ' least one of the two switches is present.
            If Not Features.Contains("PersonalLicense") And Not Features.Contains("CorporateLicense") Then
                Features.Add(New FeatureSwitch(Me, "PersonalLicense", True))
            End If
        Else
            Features.Item("TrialPeriod").Activate()
        End If

    End Sub

#Region " Shortcut Properties "
    Public ReadOnly Property IsRegistered() As Boolean
        Get
            Return MyBase.Is("Registered")
        End Get
    End Property

    Public ReadOnly Property IsTrialMode() As Boolean
        Get
            ' Trial mode ignores expiry: an expired trial still reads as trial mode, and
            ' IsTrialExpired separates the two.
            Return Not IsRegistered
        End Get
    End Property

    Public ReadOnly Property IsTrialExpired() As Boolean
        Get
            Return IsExpired("TrialPeriod")
        End Get
    End Property

#End Region

End Class
