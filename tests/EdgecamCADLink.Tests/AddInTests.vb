Imports System.IO
Imports System.Windows.Forms
Imports EdgecamCADLink
Imports Microsoft.Win32
Imports SpaceClaim.Api.V4
Imports Xunit

' One class, so that the tests, which share the registry, the commands and the open forms, run one after another.
Public Class AddInTests
    Implements IDisposable

    Private Const Settings As String = "HKEY_CURRENT_USER\SOFTWARE\Spaceclaim"
    Private Const Config As String = "LORNELOR.EdgecamCADLink.Config"
    Private Const Info As String = "LORNELOR.EdgecamCADLink.Info"
    Private Const OpenEC As String = "LORNELOR.EdgecamCADLink.OpenEC"
    Private Const SaveAs As String = "LORNELOR.EdgecamCADLink.SaveAs"

    ''' <summary>
    ''' Each test gets a new instance, so these settings are read before every test and written back
    ''' by Dispose, which removes a setting that was absent before.
    ''' </summary>
    Private ReadOnly storedVersion As Object = Registry.GetValue(Settings, "lastECVersion", Nothing)
    Private ReadOnly storedFormat As Object = Registry.GetValue(Settings, "CadLinkFormat", Nothing)
    ''' <summary>
    ''' Dispose removes the whole Planit key only when it did not exist before this test, so a real
    ''' Edgecam registration survives.
    ''' </summary>
    Private ReadOnly hadPlanit As Boolean = Registry.LocalMachine.OpenSubKey("SOFTWARE\Planit") IsNot Nothing
    ''' <summary>
    ''' Versions added by Register, so that Dispose deletes exactly those keys.
    ''' </summary>
    Private ReadOnly registered As New List(Of String)
    Private ReadOnly workingFolder As String = Environment.CurrentDirectory
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly part As String = Path.Combine(folder, "part.scdoc")
    Private ReadOnly addIn As New AddIn

    ''' <summary>
    ''' The part file holds the text "part", so SaveAs_ExportsInTheStoredFormatBesideTheDocument can
    ''' check that an export leaves it untouched.
    ''' </summary>
    Public Sub New()
        File.WriteAllText(part, "part")
        Window.ActiveWindow = New Window(New Document(part))
        ' country must be set before Initialize: the Load test expects the German texts under
        ' 1031, and the Language test changes country and initializes again.
        country = 1031
        addIn.Initialize()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Store("lastECVersion", storedVersion)
        Store("CadLinkFormat", storedFormat)
        For Each version As String In registered
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Planit\EdgeCAM\" & version)
        Next
        If Not hadPlanit Then Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Planit", False)
        Window.ActiveWindow = Nothing
        ' SaveAs_AnUnsavedDocumentGetsTheMessageIsSavedThenExported moves the working folder into
        ' the temp folder, which must be left before it is deleted.
        Environment.CurrentDirectory = workingFolder
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Stores a setting as the configuration dialog does; Nothing removes it.</summary>
    Private Shared Sub Store(name As String, value As Object)
        If value IsNot Nothing Then
            Registry.SetValue(Settings, name, value)
        Else
            ' When the key is missing, ?. skips the call, and False stops DeleteValue from
            ' throwing when the value is missing.
            Registry.CurrentUser.OpenSubKey("SOFTWARE\Spaceclaim", True)?.DeleteValue(name, False)
        End If
    End Sub

    ''' <summary>Installs the Edgecam stand-in in the test folder and registers it as that version.</summary>
    Private Sub Register(version As String)
        Directory.CreateDirectory(Path.Combine(folder, "cam"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "edgecam.exe"), Path.Combine(folder, "cam", "edgecam.exe"), True)
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Planit\EdgeCAM\" & version & "\Installation", "", folder)
        registered.Add(version)
    End Sub

    ''' <summary>
    ''' Runs the command while a user answers each dialog that it opens, the newest first: answer acts on it, and a
    ''' dialog still open after that is closed. Returns the dialogs in the order they came.
    ''' </summary>
    Private Shared Function Run(name As String, Optional answer As Action(Of Form) = Nothing) As List(Of Form)
        Dim dialogs As New List(Of Form)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ' The last visible open form is taken as the newest dialog; one opened by
                    ' another dialog comes after it.
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
                    ' A dialog already handled, such as a parent that is still open under a closed
                    ' child, is skipped so each dialog is answered once.
                    If dialog Is Nothing OrElse dialogs.Contains(dialog) Then Return
                    dialogs.Add(dialog)
                    answer?.Invoke(dialog)
                    ' Without an answer, or when the answer leaves it open, the dialog is closed
                    ' so the command can go on.
                    If dialog.Visible Then dialog.Close()
                End Sub
            timer.Start()
            ' Execute returns only when the command is done; the timer fires only while a dialog
            ' pumps messages, so a command that opens none yields an empty list.
            Command.GetCommand(name).Execute()
        End Using
        Return dialogs
    End Function

    <Fact>
    Public Sub Load_RegistersTheFourCommandsAndTheRibbonNamesThem()
        Assert.True(addIn.Connect())
        Assert.Equal("mit Edgecam öffnen", Command.GetCommand(OpenEC).Text)
        Assert.Equal("Update / Speichern als...", Command.GetCommand(SaveAs).Text)
        Assert.Equal("Konfiguration", Command.GetCommand(Config).Text)
        Assert.Equal("Information", Command.GetCommand(Info).Text)
        Dim ribbon As String = addIn.GetCustomUI()
        For Each name As String In {OpenEC, SaveAs, Config, Info}
            Assert.NotNull(Command.GetCommand(name).Image)
            Assert.NotEmpty(Command.GetCommand(name).Hint)
            ' The ribbon XML must hold a button whose command attribute is this command's name,
            ' which is how the host stub finds the command.
            Assert.Contains("<button command=""" & name & """", ribbon)
        Next
        addIn.Disconnect()
    End Sub

    <Fact>
    Public Sub Language_DutchAndOtherLocalesGetEnglishTexts()
        For Each locale As Integer In {1043, 2057}
            country = locale
            addIn.Initialize()
            Assert.Equal("open in Edgecam", Command.GetCommand(OpenEC).Text)
            Assert.Equal("update / save", Command.GetCommand(SaveAs).Text)
            ' Under these locales the configuration command is looked up by another name than
            ' Config.
            Assert.Equal("Configuration", Command.GetCommand("EdgecamCADLink.Settings").Text)
        Next
    End Sub

    <Fact>
    Public Sub Enabling_EachCommandOnlyWhileAWindowIsOpen()
        Dim open As Window = Window.ActiveWindow
        For Each name As String In {OpenEC, SaveAs, Config, Info}
            Window.ActiveWindow = Nothing
            ' Update raises Updating and returns IsEnabled, so each command must be disabled with
            ' no active window and enabled with one.
            Assert.False(Command.GetCommand(name).Update())
            Window.ActiveWindow = open
            Assert.True(Command.GetCommand(name).Update())
        Next
    End Sub

    <Fact>
    Public Sub Info_ShowsTitleAndTextsAndOKEndsIt()
        Dim title As String = Nothing, texts As String = Nothing
        Dim dialogs As List(Of Form) = Run(Info, Sub(dialog)
                                                      Dim shown As wInfo = DirectCast(dialog, wInfo)
                                                      title = shown.Text
                                                      texts = shown.rtBox1.Text & shown.rtBox2.Text
                                                      shown.bOK.PerformClick()
                                                  End Sub)
        ' The title gets the same Kopfzeile suffix as the configuration dialog.
        Assert.Equal("Info" & Kopfzeile, title)
        Assert.Contains("Musterstadt", texts)
        Assert.Contains("Jaldeto", texts)
        Assert.Equal(DialogResult.OK, Assert.Single(dialogs).DialogResult)
    End Sub

    <Fact>
    Public Sub Configuration_OffersTheRegisteredVersionsAndOKStoresTheChoice()
        Register("2009.1")
        Register("2010.2")
        ' With both settings removed, nothing is preselected, so the chosen values can only come
        ' from the dialog.
        Store("lastECVersion", Nothing)
        Store("CadLinkFormat", Nothing)
        Dim offered As New List(Of Object)
        Run(Config, Sub(dialog)
                        Dim shown As wKonfigWindow = DirectCast(dialog, wKonfigWindow)
                        offered.AddRange(shown.cbVersion.Items.Cast(Of Object)())
                        ' An install registered as "2010.2" is offered as "Version 2010.2".
                        shown.cbVersion.SelectedItem = "Version 2010.2"
                        shown.cbFormat.SelectedItem = "Step (*.stp)"
                        shown.bOK.PerformClick()
                    End Sub)
        Assert.Contains("Version 2009.1", offered)
        Assert.Contains("Version 2010.2", offered)
        Assert.Equal("Version 2010.2", Registry.GetValue(Settings, "lastECVersion", Nothing))
        Assert.Equal("Step (*.stp)", Registry.GetValue(Settings, "CadLinkFormat", Nothing))
    End Sub

    <Fact>
    Public Sub Configuration_PreselectsTheStoredValuesAndCancelStoresNothing()
        Register("2009.1")
        Register("2010.2")
        Store("lastECVersion", "Version 2009.1")
        Store("CadLinkFormat", "Parasolid (*.X_T)")
        Dim preselected As Object() = Nothing
        Run(Config, Sub(dialog)
                        Dim shown As wKonfigWindow = DirectCast(dialog, wKonfigWindow)
                        preselected = {shown.cbVersion.SelectedItem, shown.cbFormat.SelectedItem}
                        shown.cbVersion.SelectedItem = "Version 2010.2"
                        shown.cbFormat.SelectedItem = "Step (*.stp)"
                        ' Cancel must leave the registry as Store set it, though the selections
                        ' were changed.
                        shown.bCancel.PerformClick()
                    End Sub)
        Assert.Equal({"Version 2009.1", "Parasolid (*.X_T)"}, preselected)
        Assert.Equal("Version 2009.1", Registry.GetValue(Settings, "lastECVersion", Nothing))
        Assert.Equal("Parasolid (*.X_T)", Registry.GetValue(Settings, "CadLinkFormat", Nothing))
    End Sub

    <Fact>
    Public Sub SaveAs_ExportsInTheStoredFormatBesideTheDocument()
        ' No Edgecam is registered here, yet SaveAs is expected to export without any dialog.
        Store("lastECVersion", "Version 2011.20")
        ' Each row: stored format text, expected fileext, and the first line expected in
        ' part.<fileext>; for example "Step (*.stp)" gives part.stp starting "STEP export of
        ' part.scdoc", and only the ACIS row carries the ACIS version.
        For Each format As String() In {
                ({"ACIS (*.sat)", "sat", "SAT export of part.scdoc, ACIS Version_17_0"}),
                ({"Step (*.stp)", "stp", "STEP export of part.scdoc"}),
                ({"Parasolid (*.X_T)", "X_T", "Parasolid export of part.scdoc"}),
                ({"SpaceClaim (*.scdoc)", "scdoc", "SpaceClaim document part.scdoc"})}
            Store("CadLinkFormat", format(0))
            Assert.Empty(Run(SaveAs))
            Assert.Equal(format(1), addIn.fileext)
            ' The scdoc row saves the document over part.scdoc itself, so only the other formats
            ' can prove the part file is unchanged.
            If format(1) <> "scdoc" Then Assert.Equal("part", File.ReadAllText(part))
            Assert.Equal(format(2), File.ReadLines(Path.Combine(folder, "part." & format(1))).First())
        Next
    End Sub

    <Fact>
    Public Sub SaveAs_WithNoStoredFormatAsksForTheConfigurationFirst()
        Register("2009.1")
        Store("lastECVersion", "Version 2009.1")
        Store("CadLinkFormat", Nothing)
        Dim dialogs As List(Of Form) = Run(SaveAs, Sub(dialog)
                                                       Dim shown As wKonfigWindow = DirectCast(dialog, wKonfigWindow)
                                                       shown.cbFormat.SelectedItem = "Step (*.stp)"
                                                       shown.bOK.PerformClick()
                                                   End Sub)
        ' The configuration dialog is the only dialog, and the format chosen in it is used at once
        ' for the export.
        Assert.IsType(Of wKonfigWindow)(Assert.Single(dialogs))
        Assert.Equal("stp", addIn.fileext)
        Assert.True(File.Exists(Path.Combine(folder, "part.stp")))
    End Sub

    <Fact>
    Public Sub SaveAs_AnUnsavedDocumentGetsTheMessageIsSavedThenExported()
        Store("lastECVersion", "Version 2011.20")
        Store("CadLinkFormat", "Step (*.stp)")
        ' The Document stub saves a never-saved document as Document1.scdoc in the working folder,
        ' so that folder must be the test folder.
        Environment.CurrentDirectory = folder
        Window.ActiveWindow = New Window(New Document(""))
        ' The one dialog is the message about the unsaved document; afterwards the document has a
        ' path and the export takes its name, Document1.stp.
        Assert.Single(Run(SaveAs))
        Assert.Equal(Path.Combine(folder, "Document1.scdoc"), Window.ActiveWindow.Document.Path)
        Assert.True(File.Exists(Path.Combine(folder, "Document1.scdoc")))
        Assert.True(File.Exists(Path.Combine(folder, "Document1.stp")))
    End Sub

    <Fact>
    Public Sub OpenEC_LaunchesTheRegisteredEdgecamWithTheExport()
        Register("2009.1")
        Store("lastECVersion", "Version 2009.1")
        Store("CadLinkFormat", "Step (*.stp)")
        ' Edgecam runs as its own process, so its log appears later; the loop waits up to about 60
        ' seconds, 600 times 100 ms.
        Assert.Empty(Run(OpenEC))
        Dim log As String = Path.Combine(folder, "edgecam.log")
        Dim waited As Integer = 0
        Do Until File.Exists(log) OrElse waited > 600
            Threading.Thread.Sleep(100)
            waited += 1
        Loop
        Assert.Equal("opened " & Path.Combine(folder, "part.stp") & ": STEP export of part.scdoc", File.ReadLines(log).First())
    End Sub

    <Fact>
    Public Sub OpenEC_WithNoInstallOfTheStoredVersionShowsTheMessageAndLaunchesNothing()
        Register("2009.1")
        ' Only 2009.1 is registered, so the stored 2010.1 has no install.
        Store("lastECVersion", "Version 2010.1")
        Store("CadLinkFormat", "Step (*.stp)")
        Assert.Single(Run(OpenEC))
        ' Gives a wrongly started Edgecam two seconds to write its log before its absence is
        ' checked.
        Threading.Thread.Sleep(2000)
        Assert.False(File.Exists(Path.Combine(folder, "edgecam.log")))
    End Sub

    <Fact>
    Public Sub ReleaseCheck_RefusesAVersionAbove2012_1WithTheMessageAndExportsNothing()
        ' 2012.1 itself passes the check; only the registered 2012.2 above it must be refused.
        Assert.True(ECVersionscheck(2012.1))
        Register("2012.2")
        Store("lastECVersion", "Version 2012.2")
        Store("CadLinkFormat", "Step (*.stp)")
        Assert.Single(Run(OpenEC))
        Assert.False(File.Exists(Path.Combine(folder, "part.stp")))
    End Sub

End Class
