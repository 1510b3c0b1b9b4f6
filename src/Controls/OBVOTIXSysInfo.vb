''' <summary>
''' The body of the About window: the picture, title, version, description and disclaimer it is
''' given, and the system the program runs on (operating system, runtime, machine).
''' </summary>
Public Class OBVOTIXSysInfo
    Inherits UserControl

    Private picLogo As PictureBox
    Private lblTitle As Label
    Private lblVersion As Label
    Private lblDescription As Label
    Private txtSystem As TextBox
    Private lblDisclaimer As Label
    Private propVersion As String

    Public Property ApplicationID As String

    Public Sub New()
        picLogo = New PictureBox()
        lblTitle = New Label()
        lblVersion = New Label()
        lblDescription = New Label()
        txtSystem = New TextBox()
        lblDisclaimer = New Label()

        ' The picture takes 96 px at the left, so the labels start at x = 112 (8 margin + 96 + 8
        ' gap). Their width of 330 ends them at 442, the same right edge as the system box (8 +
        ' 434), leaving an 8 px margin inside the 450-wide control.
        picLogo.SetBounds(8, 8, 96, 96)
        picLogo.SizeMode = PictureBoxSizeMode.Zoom
        lblTitle.SetBounds(112, 8, 330, 24)
        ' The bold title uses whatever font family the control has when it is constructed.
        lblTitle.Font = New Font(Me.Font.FontFamily, 12, FontStyle.Bold)
        lblVersion.SetBounds(112, 34, 330, 18)
        lblDescription.SetBounds(112, 54, 330, 50)
        txtSystem.SetBounds(8, 112, 434, 120)
        txtSystem.Multiline = True
        txtSystem.ReadOnly = True
        txtSystem.TabStop = False
        txtSystem.ScrollBars = ScrollBars.Vertical
        ' The system text is built once, here in the constructor, and is not refreshed later.
        txtSystem.Text = SystemDescription()
        lblDisclaimer.SetBounds(8, 240, 434, 60)

        ' The three text labels stretch sideways with the control but keep their height. The
        ' system box takes all vertical growth, and the disclaimer stays pinned to the bottom
        ' edge.
        For Each c As Control In New Control() {lblTitle, lblVersion, lblDescription}
            c.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Next
        txtSystem.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblDisclaimer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' The size is set before AddRange, so the anchored children take their edge distances from
        ' this 450 x 310 layout.
        Me.Size = New Size(450, 310)
        Me.Controls.AddRange(New Control() {picLogo, lblTitle, lblVersion, lblDescription, txtSystem, lblDisclaimer})
    End Sub

    Public Property Picture As Image
        Get
            Return picLogo.Image
        End Get
        Set(ByVal value As Image)
            picLogo.Image = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    ''' <summary>Shown as "Version " followed by the value.</summary>
    Public Property Version As String
        Get
            Return propVersion
        End Get
        Set(ByVal value As String)
            propVersion = value
            lblVersion.Text = "Version " & value
        End Set
    End Property

    Public Property Description As String
        Get
            Return lblDescription.Text
        End Get
        Set(ByVal value As String)
            lblDescription.Text = value
        End Set
    End Property

    Public Property Disclaimer As String
        Get
            Return lblDisclaimer.Text
        End Get
        Set(ByVal value As String)
            lblDisclaimer.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Operating system, runtime (Mono's own version when it runs under Mono), machine, user and
    ''' screen, one per line.
    ''' </summary>
    Friend Shared Function SystemDescription() As String
        ' This is the fallback text: Environment.Version is the common language runtime's version.
        Dim Runtime As String = ".NET Framework " & Environment.Version.ToString()
        ' Type.GetType returns Nothing when no Mono.Runtime type is loaded, so outside Mono the
        ' fallback text stays.
        Dim MonoRuntime As Type = Type.GetType("Mono.Runtime")

        If MonoRuntime IsNot Nothing Then
            ' GetDisplayName is static and non-public, hence these binding flags. If the method is
            ' not found, the fallback text is kept.
            Dim DisplayName As Reflection.MethodInfo = MonoRuntime.GetMethod("GetDisplayName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            If DisplayName IsNot Nothing Then Runtime = "Mono " & CStr(DisplayName.Invoke(Nothing, Nothing))
        End If

        ' The lines are joined with vbCrLf so the multiline box shows one item per line. The
        ' 64-bit test describes the operating system, not this process, and only the primary
        ' screen is measured.
        Return "Operating system: " & Environment.OSVersion.VersionString & If(Environment.Is64BitOperatingSystem, " (64-bit)", " (32-bit)") & vbCrLf &
               "Runtime: " & Runtime & vbCrLf &
               "Machine: " & Environment.MachineName & ", " & Environment.ProcessorCount & " processor(s)" & vbCrLf &
               "User: " & Environment.UserName & vbCrLf &
               "Screen: " & Screen.PrimaryScreen.Bounds.Width & " x " & Screen.PrimaryScreen.Bounds.Height
    End Function

End Class
