Imports System.IO
Imports System.Threading
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro

''' <summary>
''' A launcher window of tiles. Three tiles each start a helper program from a fixed install folder,
''' but only if the form's Admin flag is set; otherwise they show a message, and if the program is
''' missing they open a help page instead. Another tile starts a dashboard program hidden, passing a
''' database path. On load, a worker thread asks a license web service for the latest version, then
''' switches to the UI thread to write both versions into a tile. Admin is set during Load from the
''' command line, so tile clicks read it afterwards.
''' </summary>
Public Class Form3
    ''' <summary>
    ''' Set only in Form3_Load. It is True only when the first argument after the program path
    ''' equals "Admin".
    ''' </summary>
    Dim Admin As Boolean = False
    Sub New()
        StyleManager.MetroColorGeneratorParameters = _
            New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(ColorScheme.GetColor("0E6D38"), ColorScheme.GetColor("0E6D38"))
        InitializeComponent()

    End Sub
    Private Sub MetroTileItem1_Click(sender As Object, e As EventArgs) Handles MetroTileItem1.Click

        ' Existence is checked before Admin, so a missing program always opens the help page,
        ' whatever the rights.
        If File.Exists("C:\Program Files\PriraVia\Family Browser r2\Apps\MultipleTags.exe") Then
            If (Admin = True) Then
                Process.Start("C:\Program Files\PriraVia\Family Browser r2\Apps\MultipleTags.exe")
            Else
                MessageBox.Show("You need to be an Admin to run this App.", "Admin permission required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            Process.Start("http://www.priravia-support.com/Family_Browser:User_Guide#Multi_Tagger")
        End If

    End Sub

    Private Sub MetroTileItem2_Click(sender As Object, e As EventArgs) Handles MetroTileItem2.Click
        Dim startPath As String = "C:\FB|Indexing\fbdb2018.db"
        Dim startInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo("C:\Program Files\PriraVia\Family Browser Dashboard\Dashboard.exe", startPath)
        ' CreateNoWindow only takes effect when UseShellExecute is False. The database path is the
        ' single argument string.
        startInfo.UseShellExecute = False
        startInfo.CreateNoWindow = True
        Dim app As Process = New Process()
        app.StartInfo = startInfo
        app.Start()
    End Sub
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The thread is started before the arguments are read; getVerInfo does not use Admin, so
        ' that order has no effect. The thread is a foreground thread by default, so it can keep
        ' the process alive until the web call returns.
        Dim thVer As New System.Threading.Thread(AddressOf getVerInfo)
        thVer.Start()

        Dim args() As String = Environment.GetCommandLineArgs()

        ' Element 0 of GetCommandLineArgs is the program path, so "app.exe Admin" gives args(1) =
        ' "Admin" and Admin = True.
        If args.Length > 1 Then
            If args(1) = "Admin" Then
                Admin = True
            Else
                Admin = False
            End If
        Else
            Admin = False
        End If

    End Sub
    Private Sub getVerInfo()
        Dim errorMessage As String = String.Empty
        Dim strcustomerName As String = String.Empty
        Dim strcustomerEmailAddress As String = String.Empty
        ' The assembly version is read as a four-part Version, e.g. 2.1.0.0.
        Dim installedVersion As New Version(Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
        Dim latestVersion As String = Nothing
        Dim mylicenseValidator As New LanreVio.QLM.LicenseValidator()

        '/// Get latest version
        Dim strlocationOfQlmWebservice As String = "https://quicklicensemanager.com/priravia/qlm/qlmservice.asmx"
        latestVersion = mylicenseValidator.QlmLicenseObject.GetLatestVersion(strlocationOfQlmWebservice, 26, 1, 0, errorMessage, strcustomerName,
                                                                        strcustomerEmailAddress)
        ' Tile properties belong to the UI thread, so the updates are marshalled there with
        ' Invoke, which blocks this worker until they finish.
        Me.Invoke(Sub()
            ' Replace only changes the text if the tile still holds this exact placeholder,
            ' spacing included; otherwise the text stays as it is.
            MetroTileItem4.Text = MetroTileItem4.Text.Replace("Installed Version: Retrieving...", "Installed Version: " & installedVersion.ToString)

            MetroTileItem4.Text = MetroTileItem4.Text.Replace("Latest Version:     Retrieving...", "Latest Version:     " & latestVersion.ToString)

            If installedVersion.ToString <> latestVersion.ToString Then
                MetroTileItem4.AutoRotateFramesInterval = 6000
                ' The click handler is attached only when the versions differ, so a matching tile
                ' does nothing when clicked.
                AddHandler MetroTileItem4.Click, AddressOf MetroTileItem4_Click
            Else
                MetroTileItem4.AutoRotateFramesInterval = 0
            End If
        End Sub)
    End Sub
    ''' <summary>
    ''' This has no Handles clause; it is wired up only by the AddHandler call in getVerInfo.
    ''' </summary>
    Private Sub MetroTileItem4_Click(sender As Object, e As EventArgs)
        Process.Start("http://www.priravia-support.com/Family_Browser:User_Guide#Current_version.")
    End Sub

    Private Sub MetroTileItem5_Click(sender As Object, e As EventArgs) Handles MetroTileItem5.Click

        If File.Exists("C:\Program Files\PriraVia\Family Browser r2\Apps\SYVOTRO_UserPro.exe") Then
            If (Admin = True) Then
                Process.Start("C:\Program Files\PriraVia\Family Browser r2\Apps\SYVOTRO_UserPro.exe")
            Else
                MessageBox.Show("You need to be an Admin to run this App.", "Admin permission required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Else
            Process.Start("http://www.priravia-support.com/Family_Browser:User_Guide#User_Manager_Pro")
        End If
    End Sub

    Private Sub MetroTileItem3_Click(sender As Object, e As EventArgs) Handles MetroTileItem3.Click
        If File.Exists("C:\Program Files\PriraVia\Family Browser r2\Apps\ZalvaDex.exe") Then
            If (Admin = True) Then
                Process.Start("C:\Program Files\PriraVia\Family Browser r2\Apps\ZalvaDex.exe")
            Else
                MessageBox.Show("You need to be an Admin to run this App.", "Admin permission required", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            Process.Start("http://www.priravia-support.com/Family_Browser:User_Guide#File_Pather")
        End If
    End Sub
End Class
