' Registers SpaceClaim ribbon commands that export the active document in a format stored in the
' registry and open the exported file in an external CAM program. Initialize reads the system
' locale into country, and each Initialize... method then creates a command whose text depends on
' that locale and attaches its Updating and Executing handlers. OpenEC calls SaveAsSat, which
' exports the file and records its extension in the shared fileext field. OpenEC then calls
' SearchEdgecam to fill ApplicationMap from the registry, and getECpath to find the install folder
' for the version stored under lastECVersion. The configuration and info commands only show modal
' dialogs.
Imports SpaceClaim.Api.V4
Imports SpaceClaim.Api.V4.Extensibility
Imports SpaceClaim.Api.V4.Geometry
Imports SpaceClaim.Api.V4.Modeler
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Permissions

''' <summary>
''' Implements the three add-in interfaces so the host can connect the add-in, create its commands
''' and load its ribbon markup.
''' </summary>
Public Class AddIn
    Inherits AddInBase
    Implements ICommandExtensibility, IRibbonExtensibility, IExtensibility
    ''' <summary>
    ''' Extension of the last file SaveAsSat produced (sat, stp, X_T or scdoc), or empty when it
    ''' produced nothing; OpenEC uses it to build the file path it passes to the CAM program.
    ''' </summary>
    Public fileext As String
    'SPRACHEN 1031= DEUTSCH
    '          1043= NL
    '          2057= ENGLisch
    '---------------------------------------------------

    Private Const ConfigCommandName As String = "LORNELOR.EdgecamCADLink.Config"
    Private Const InfoCommandName As String = "LORNELOR.EdgecamCADLink.Info"
    Private Const OpenECCommandName As String = "LORNELOR.EdgecamCADLink.OpenEC"
    ''' <summary>
    ''' Pairs a "Version &lt;subkey&gt;" label with the folder read for that version from the
    ''' registry; SearchEdgecam appends a backslash to each folder.
    ''' </summary>
    Structure app_map
        Dim version As String
        Dim path As String
    End Structure
    ''' <summary>
    ''' Fixed tables with 21 slots (0 to 20), refilled from index 0 on each SearchEdgecam call;
    ''' slots past the last entry found keep what an earlier call wrote, or Nothing.
    ''' </summary>
    Public ApplicationMap(20) As app_map
    Public PartModelMap(20) As app_map
    Public debugmode_mm As Boolean
    Private Const SaveAsCommandName As String = "LORNELOR.EdgecamCADLink.SaveAs"
#Region "IExtensibility setup"
    Public Function Connect() As Boolean Implements IExtensibility.Connect
        ' called when the add-in is connected
        ' return false to interrupt the loading of the Add-in

        Return True

    End Function

    Public Sub Disconnect() Implements IExtensibility.Disconnect
        ' called when the add-in is disconnected

    End Sub

    Public Sub Initialize() Implements ICommandExtensibility.Initialize
        ' With On Error Resume Next, each later statement runs even if an earlier one throws, so a
        ' failure while setting up one command does not stop the others from being created.
        On Error Resume Next
        ' country must be set before the Initialize calls below, because each of them picks its
        ' texts from it.
        country = GetSystemDefaultLCID()

        'Sprache===
        InitializeRibbonCommands()
        InitializeEdgecamCADLink_OpenEC()
        InitializeEdgecamCADLink_SaveAs()
        InitializeEdgecamCADLink_Config()
        InitializeEdgecamCADLink_Info()
    End Sub

    ' Here we define the Add-in specific ribbon.
    ' For more information on the markup, please see the
    ' \\Documentation\CustomizingSCUI.pdf file included 
    ' with the SpaceClaim.API.Interop download found here:
    ' http://code.msdn.microsoft.com/spaceclaim
    Public Function GetCustomUI() As String Implements IRibbonExtensibility.GetCustomUI
        Return My.Resources.Ribbon
    End Function
#End Region

#Region "Command setup"
    '###############################################################
    '################ Ribbon Commands
    '###############################################################
    Public Sub InitializeRibbonCommands()
        ' Creates the tab and three buttons with display text only; unlike the commands built by
        ' the other Initialize methods, these get no Updating or Executing handlers. The variable
        ' is reused, so the first Text assignment in each branch labels the tab command.
        Dim command As Command = Command.Create("EdgecamCADLink.RibbonTab")
        ' Codes 1031, 3079 and 2055 get German text; the 1043 branch and the fallback set
        ' identical English text.
        If (country = 1031 Or country = 3079 Or country = 2055) Then
            command.Text = "Edgecam CAD-Link"
            command = Command.Create("EdgecamCADLink.Edgecam")
            command.Text = "Speichern"
            command = Command.Create("EdgecamCADLink.Settings")
            command.Text = "Konfiguration"
            command = Command.Create("EdgecamCADLink.Info")
            command.Text = "Informationen"
        ElseIf country = 1043 Then
            command.Text = "Edgecam CAD-Link"
            command = Command.Create("EdgecamCADLink.Edgecam")
            command.Text = "Save"
            command = Command.Create("EdgecamCADLink.Settings")
            command.Text = "Configuration"
            command = Command.Create("EdgecamCADLink.Info")
            command.Text = "Information"
        Else
            command.Text = "Edgecam CAD-Link"
            command = Command.Create("EdgecamCADLink.Edgecam")
            command.Text = "Save"
            command = Command.Create("EdgecamCADLink.Settings")
            command.Text = "Configuration"
            command = Command.Create("EdgecamCADLink.Info")
            command.Text = "Information"
        End If
    End Sub


#End Region

#Region "Configurator Setup"
    '###############################################################
    '################ Configurator Commands
    '###############################################################
    Public Sub InitializeEdgecamCADLink_Config()
        Dim command As Command = command.Create(ConfigCommandName)
        If (country = 1031 Or country = 3079 Or country = 2055) Then
            command.Text = "Konfiguration"
            command.Hint = "Konfigurieren Sie die Schnittstelle"
        ElseIf country = 1043 Then
            command.Text = "Configuration"
            command.Hint = "Configurate the CAD-Link"
        Else
            command.Text = "Configuration"
            command.Hint = "Configurate the CAD-Link"
        End If
        command.Image = My.Resources.edgeutil
        AddHandler command.Updating, AddressOf EdgecamCADLink_Config_Updating
        AddHandler command.Executing, AddressOf EdgecamCADLink_Config_Executing
    End Sub
    ''' <summary>
    ''' Enables the command only while a window is open.
    ''' </summary>
    Public Sub EdgecamCADLink_Config_Updating(sender As Object, e As EventArgs)
        Dim command As Command = CType(sender, Command)
        command.IsEnabled = Window.ActiveWindow IsNot Nothing
    End Sub
    Public Sub EdgecamCADLink_Config_Executing(sender As Object, e As EventArgs)

        ' ShowDialog blocks until the configuration window is closed.
        Dim frm As New wKonfigWindow
        frm.ShowDialog()
    End Sub
#End Region

#Region "Info"
    Public Sub InitializeEdgecamCADLink_Info()
        Dim command As Command = command.Create(InfoCommandName)
        If (country = 1031 Or country = 3079 Or country = 2055) Then
            command.Text = "Information"
            command.Hint = "Programm- Informationen"
        ElseIf country = 1043 Then
            command.Text = "Information"
            command.Hint = "Program- Information"
        Else
            command.Text = "Information"
            command.Hint = "Program- Information"
        End If
        command.Image = My.Resources.lornelor_trans
        AddHandler command.Updating, AddressOf EdgecamCADLink_Info_Updating
        AddHandler command.Executing, AddressOf EdgecamCADLink_Info_Executing
    End Sub
    Public Sub EdgecamCADLink_Info_Updating(sender As Object, e As EventArgs)
        Dim command As Command = CType(sender, Command)
        command.IsEnabled = Window.ActiveWindow IsNot Nothing
    End Sub
    Public Sub EdgecamCADLink_Info_Executing(sender As Object, e As EventArgs)

        ' Shown modally, like the configuration window.
        Dim frm As New wInfo
        frm.ShowDialog()
    End Sub
#End Region

#Region "OpenEC"
    Public Sub InitializeEdgecamCADLink_OpenEC()
        Dim command As Command = command.Create(OpenECCommandName)
        If (country = 1031 Or country = 3079 Or country = 2055) Then
            command.Text = "mit Edgecam öffnen"
            command.Hint = "das aktuelle Dokument wird mit Edgecam geöffnet"
        ElseIf country = 1043 Then
            command.Text = "open in Edgecam"
            command.Hint = "open the current file in Edgecam"
        Else
            command.Text = "open in Edgecam"
            command.Hint = "open the current file in Edgecam"
        End If
        command.Image = My.Resources.EdgecamOpen
        AddHandler command.Updating, AddressOf EdgecamCADLink_OpenEC_Updating
        AddHandler command.Executing, AddressOf EdgecamCADLink_OpenEC_Executing
    End Sub
    ''' <summary>
    ''' This gate matters because the Executing handler passes Window.ActiveWindow straight into
    ''' OpenEC, which reads its Document; with no window open, the command cannot run.
    ''' </summary>
    Public Sub EdgecamCADLink_OpenEC_Updating(sender As Object, e As EventArgs)
        Dim command As Command = CType(sender, Command)
        command.IsEnabled = Window.ActiveWindow IsNot Nothing
    End Sub
    Public Sub EdgecamCADLink_OpenEC_Executing(sender As Object, e As EventArgs)
        OpenEC(Window.ActiveWindow)
    End Sub
    ''' <summary>
    ''' Runs the whole hand-off in order: version check, saving an unsaved document, export through
    ''' SaveAsSat, locating the CAM installation, then launching it with the exported file. Each
    ''' Exit Sub leaves the program unlaunched, though the exported file may already have been
    ''' written.
    ''' </summary>
    Public Sub OpenEC(window As Window)
        Dim stempfad As String
        Dim ECFILE As String
        Dim lastECVer As String
        lastECVer = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "lastECVersion", Nothing)
        'Wenn International gewählt, wird ins amerikanische Dezimalformat umgewandelt:
        Dim ECVerint As Double = Val(Trim(Replace(lastECVer, "Version ", "")))
        ' ECVerint is the stored label without its prefix; for example, "Version 2011.20" becomes
        ' "2011.20" and Val gives 2011.2. A missing value gives 0. A False result ends the command
        ' before anything is saved or exported.
        If ECVersionscheck(ECVerint) = False Then Exit Sub
        ' An unsaved document has an empty Path, so the user is told and Save is called, giving
        ' the export below a file name to derive its own from.
        If window.Document.Path = "" Then
            If country = 1031 Or country = 3079 Or country = 2055 Then
                MsgBox("Die Datei muß zunächst als SpaceClaim- Dokument gespeichert werden.", vbInformation)
            ElseIf country = 1043 Then
                MsgBox("Bestand dient eerst opgeslagen te worden as SpaceClaim document", MsgBoxStyle.Information)
            Else
                MsgBox("The file needs to be saved as a SCDOC prior to opeing Edgecam", MsgBoxStyle.Information)
            End If
            window.Document.Save()
        End If
        ' SaveAsSat must run before the next line, because it sets fileext. If the export
        ' fails or the configured format matches no case, fileext stays empty and nothing
        ' is opened.
        SaveAsSat(Window.ActiveWindow)
        ' Swaps scdoc in the document path for the exported extension; for example,
        ' C:\Parts\Block.scdoc with fileext stp gives C:\Parts\Block.stp, the same name SaveAsSat
        ' wrote with Path.ChangeExtension.
        ECFILE = window.Document.Path.Replace("scdoc", fileext) '  filename Ohne Extension
        stempfad = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Planit\Edgecam\2011.20\Installation", "", Nothing)
        If stempfad = "" Then
            stempfad = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\wow6432node\Planit\Edgecam\2011.20\Installation", "", Nothing)
        End If
        ' Must run before getECpath, because getECpath searches only ApplicationMap, which
        ' SearchEdgecam refills from the registry.
        SearchEdgecam()
        lastVer = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "lastECVersion", Nothing)
        stempfad = getECpath(lastVer)
        ' Covers both the "NULL" string that getECpath returns when no slot matches and an empty
        ' or Nothing path, which VB compares equal to "".
        If stempfad = "" Or stempfad = "NULL" Then
            If country = 1031 Or country = 3079 Or country = 2055 Then
                MsgBox("Es wurde keine Edgecam Version 2011.20 auf diesem PC gefunden!", vbCritical)
                Exit Sub

            ElseIf country = 1043 Then
                MsgBox("Geen edgecam 2011.20 gevonden op deze computer!", vbCritical)
                Exit Sub
            Else
                MsgBox("No edgecam 2011.20 found on this computer!", vbCritical)
                Exit Sub
            End If
        End If
        ' Folders from SearchEdgecam already end in a backslash, so appending here doubles the
        ' separator; for example, C:\Apps\X\ plus \cam\... gives C:\Apps\X\\cam\..., and the loop
        ' below reduces each run of backslashes to one.
        stempfad = stempfad + "\cam\edgecam.exe"
        Do While InStr(stempfad, "\\") > 0
            stempfad = Replace(stempfad, "\\", "\")
        Loop
        ' Checked only after the lookup and its messages, so an export that produced nothing ends
        ' the command here without a further message.
        If fileext = "" Then Exit Sub
        Dim launchstr As String
        ' Each path is wrapped in double quotes so that spaces in either survive the command-line
        ' split, e.g. "C:\Apps\X\cam\<exe>" "C:\Parts\Block.stp".
        launchstr = """" & stempfad & """ """ & ECFILE & """"
        Try
            ' A failed launch is shown to the user.
            Call Shell(launchstr, AppWinStyle.MaximizedFocus)
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds ApplicationMap and PartModelMap from two vendor trees under HKLM, plus a
    ''' part-modeler tree. Each tree is opened first in the Wow6432Node view, and in the native view
    ''' only if that key is absent. Entries are written from native trees first, then Wow6432Node
    ''' trees, and getECpath takes the first match in that order.
    ''' </summary>
    Friend Sub SearchEdgecam()
        Dim RegistryData() As String
        Dim entry As String
        Dim subK1 As RegistryKey = Nothing
        Dim subK3b As RegistryKey = Nothing
        Dim subK1b As RegistryKey = Nothing
        Dim subK2b As RegistryKey = Nothing
        Dim subK3 As RegistryKey = Nothing
        Dim subK2 As RegistryKey = Nothing
        Dim etchExists As Boolean
        Dim etchExistsNew As Boolean
        Dim PMExists As Boolean
        Dim PMExistsNew As Boolean
        Dim k1Exists As Boolean
        Dim k2Exists As Boolean
        etchExistsNew = False
        etchExists = False
        PMExistsNew = False
        PMExists = False
        k2Exists = False
        k1Exists = False
        ' OpenSubKey returns Nothing for a missing key; that test alone picks which view is read,
        ' and the opened key is kept for GetSubKeyNames below.
        subK2b = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Pathtrace\EdgeCAM")
        If subK2b Is Nothing Then
            etchExists = False
        Else
            etchExists = True
        End If
        If Not etchExists Then
            subK3b = Registry.LocalMachine.OpenSubKey("SOFTWARE\Pathtrace\EdgeCAM")
            If subK3b Is Nothing Then
                etchExistsNew = False
            Else
                etchExistsNew = True
            End If
        End If
        subK2 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Pathtrace\EdgeCAM Part Modeler")
        If subK2 Is Nothing Then
            PMExists = False
        Else
            PMExists = True
        End If
        If Not PMExists Then
            subK3 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Pathtrace\EdgeCAM Part Modeler")
            If subK3 Is Nothing Then
                PMExistsNew = False
            Else
                PMExistsNew = True
            End If
        End If
        subK1b = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Planit\EdgeCAM")
        If subK1b Is Nothing Then
            k1Exists = False
        Else
            k1Exists = True
        End If
        If Not k1Exists Then
            subK1 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Planit\EdgeCAM")
            If subK1 Is Nothing Then
                k2Exists = False
            Else
                k2Exists = True
            End If
        End If

        ' k and PMx are running write positions shared across all trees, so the entries of each
        ' tree follow those of the trees read before it.
        Dim k As Integer, PMx As Integer
        k = 0
        If etchExistsNew Then
            RegistryData = subK3b.GetSubKeyNames()
            For Each entry In RegistryData
                ' Only subkeys whose first character is a digit count as versions; a subkey
                ' 2011.20 becomes "Version 2011.20", while a subkey whose name starts with a
                ' letter is skipped.
                If IsNumeric(Left(entry, 1)) Then
                    ApplicationMap(k).version = "Version " + entry
                    ' This tree keeps the folder in the "Local Files" value of <version>\Location;
                    ' if the value is absent, the default "" is used and the stored path is just
                    ' "\".
                    ApplicationMap(k).path = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Pathtrace\EdgeCAM\" + entry & "\Location", "Local Files", "") + "\"
                    k = k + 1
                End If
            Next
            subK3b.Close()
        End If
        If k2Exists Then
            RegistryData = subK1.GetSubKeyNames()
            For Each entry In RegistryData
                If IsNumeric(Left(entry, 1)) Then
                    ApplicationMap(k).version = "Version " + entry
                    ' This tree keeps the folder in the unnamed default value of
                    ' <version>\Installation, which is why the value name is empty.
                    ApplicationMap(k).path = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Planit\EdgeCAM\" + entry & "\Installation\", "", "") + "\"
                    k = k + 1
                End If
            Next
            subK1.Close()
        End If
        ' The Wow6432Node trees are read last, continuing from the current k.
        If etchExists Then
            RegistryData = subK2b.GetSubKeyNames()
            For Each entry In RegistryData
                If IsNumeric(Left(entry, 1)) Then
                    ApplicationMap(k).version = "Version " + entry
                    ApplicationMap(k).path = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Pathtrace\EdgeCAM\" + entry & "\Location", "Local Files", "") + "\"
                    k = k + 1
                End If
            Next
            subK2b.Close()
        End If
        If k1Exists Then
            RegistryData = subK1b.GetSubKeyNames()
            For Each entry In RegistryData
                If IsNumeric(Left(entry, 1)) Then
                    ApplicationMap(k).version = "Version " + entry
                    ApplicationMap(k).path = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Planit\EdgeCAM\" + entry & "\Installation\", "", "") + "\"
                    k = k + 1
                End If
            Next
            subK1b.Close()
        End If
        ' Part-modeler entries use their own table and counter and follow the same
        ' native-then-Wow6432Node order.
        PMx = 0
        If PMExistsNew Then
            RegistryData = subK3.GetSubKeyNames()
            For Each entry In RegistryData
                If IsNumeric(Left(entry, 1)) Then
                    PartModelMap(PMx).version = "Version " + entry
                    PartModelMap(PMx).path = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Pathtrace\EdgeCAM Part Modeler\" + entry & "\Location\", "Local Files", "") + "\"
                    PMx = PMx + 1
                End If
            Next
            subK3.Close()
        End If
        If PMExists Then
            RegistryData = subK2.GetSubKeyNames()
            For Each entry In RegistryData
                If IsNumeric(Left(entry, 1)) Then
                    PartModelMap(PMx).version = "Version " + entry
                    PartModelMap(PMx).path = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Pathtrace\EdgeCAM Part Modeler\" + entry & "\Location\", "Local Files", "") + "\"
                    PMx = PMx + 1
                End If
            Next
            subK2.Close()
        End If
        ' Only ApplicationMap is counted here, so finding part-modeler entries alone still shows
        ' this message.
        If k = 0 Then
            MsgBox("cannot find any Edgecam- Installation!", MsgBoxStyle.OkOnly)
        End If
    End Sub

    ''' <summary>
    ''' Linear search for the first slot whose label equals txt exactly, e.g. "Version 2011.20". It
    ''' returns that slot's folder, or the string "NULL" when nothing matches. The VB = operator
    ''' treats Nothing and "" alike.
    ''' </summary>
    Private Function getECpath(ByVal txt As String) As String
        Dim ret As String
        ret = "NULL"
        For i As Integer = 0 To ApplicationMap.Length - 1
            If txt = ApplicationMap(i).version Then
                ret = ApplicationMap(i).path
                Exit For
            End If
        Next
        getECpath = ret
    End Function
    ''' <summary>
    ''' Same lookup over PartModelMap, with the same "NULL" result when nothing matches.
    ''' </summary>
    Private Function getPMpath(ByVal txt As String) As String
        Dim ret As String
        ret = "NULL"
        For i As Integer = 0 To PartModelMap.Length - 1
            If txt = PartModelMap(i).version Then
                ret = PartModelMap(i).path
                Exit For
            End If
        Next
        getPMpath = ret
    End Function
#Region "SaveAs."
    ''' <summary>
    ''' Blocks the calling thread by polling DateAndTime.Timer until it passes two seconds after the
    ''' start.
    ''' </summary>
    Private Sub wait(ByVal n As Integer)
        Dim t0 As Double
        Dim t1 As Double
        t0 = DateAndTime.Timer
        t1 = t0 + 2
        Do While t0 < t1
            t0 = DateAndTime.Timer
        Loop
    End Sub
    ''' <summary>
    ''' Checks for the file at mypath &amp; myProg, so mypath must end with a separator, as the
    ''' folders from SearchEdgecam do. It then starts the program with myDoc after a single space,
    ''' unquoted, and pauses about two seconds through wait. A missing program only shows a message
    ''' naming both parts.
    ''' </summary>
    Private Sub launchmyapp(ByVal mypath As String, ByVal myProg As String, ByVal myDoc As String, ByVal mymessage As String, ByVal ws As AppWinStyle)
        If System.IO.File.Exists(mypath & myProg) = True Then
            Call Shell(mypath & myProg & " " & myDoc, ws)
            wait(2)
        Else
            MsgBox("Unable to locate application" + Chr(13) + Chr(10) + "path=" & mypath + Chr(13) + Chr(10) + "prog=" + myProg, vbOKOnly, "Installation Issue")
        End If
    End Sub

    Public Sub InitializeEdgecamCADLink_SaveAs()
        Dim command As Command = command.Create(SaveAsCommandName)
        ' Text and Hint are set again in every branch below, so the branch values are the ones
        ' shown.
        command.Text = "Update / Speichern als..."
        command.Hint = "Das Modell wird in Edgecam aktualisiert oder speichert das Modell im konfigurierten Format"
        If (country = 1031 Or country = 3079 Or country = 2055) Then
            command.Text = "Update / Speichern als..."
            command.Hint = "Das Modell wird in Edgecam aktualisiert oder speichert das Modell im konfigurierten Format"
        ElseIf country = 1043 Then
            command.Text = "update / save"
            command.Hint = "the model will be updated or saved as the configurated format"
        Else
            command.Text = "update / save"
            command.Hint = "the model will be updated or saved as the configurated format"
        End If
        command.Image = My.Resources.EdgecamReload
        AddHandler command.Updating, AddressOf EdgecamCADLink_SaveAs_Updating
        AddHandler command.Executing, AddressOf EdgecamCADLink_SaveAs_Executing
    End Sub
    Public Sub EdgecamCADLink_SaveAs_Updating(sender As Object, e As EventArgs)
        Dim command As Command = CType(sender, Command)
        command.IsEnabled = Window.ActiveWindow IsNot Nothing
    End Sub
    ''' <summary>
    ''' If no CadLinkFormat is stored yet, the configuration dialog is shown first; the VB = Nothing
    ''' test is also true for an empty string. SaveAsSat reads the value again, so whatever the
    ''' dialog stored applies to this export.
    ''' </summary>
    Public Sub EdgecamCADLink_SaveAs_Executing(sender As Object, e As EventArgs)
        Dim sCADLinkFormat As String
        sCADLinkFormat = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "CadLinkFormat", Nothing)
        If sCADLinkFormat = Nothing Then
            Dim frm As New wKonfigWindow
            frm.ShowDialog()
        End If
        SaveAsSat(Window.ActiveWindow)
    End Sub
    ''' <summary>
    ''' Writes the active document beside its .scdoc file in the format named by CadLinkFormat and
    ''' records the extension in fileext for OpenEC. It is called both by the SaveAs command and by
    ''' OpenEC, so it repeats the version check and the unsaved-document handling itself.
    ''' </summary>
    Public Sub SaveAsSat(window As Window)
        Dim sCADLinkFormat As String
        Dim lastECVer As String
        Dim acversion As AcisVersion? = Nothing
        lastECVer = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "lastECVersion", Nothing)
        'Wenn International gewählt, wird ins amerikanische Dezimalformat umgewandelt:
        Dim ECVerint As Double = Val(Trim(Replace(lastECVer, "Version ", "")))
        If ECVersionscheck(ECVerint) = False Then Exit Sub
        If window.Document.Path = "" Then
            If country = 1031 Or country = 3079 Or country = 2055 Then
                MsgBox("Die Datei muß zunächst als SpaceClaim- Dokument gespeichert werden.", vbCritical)
            ElseIf country = 1043 Then
                MsgBox("Bestand dient eerst opgeslagen te worden as SpaceClaim document", vbCritical)
            Else
                MsgBox("The file needs to be saved as a SCDOC prior to opeing Edgecam", vbCritical)
            End If
            window.Document.Save()
        End If
        ' Read after any Save above, so the value is current even if the configuration dialog was
        ' just closed.
        sCADLinkFormat = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "CadLinkFormat", Nothing)

        ' Each case string must equal the stored CadLinkFormat text exactly. Any other value
        ' exports nothing and leaves fileext empty.
        fileext = ""
        Select Case sCADLinkFormat
            Case "ACIS (*.sat)"
                ' Each case catches only InvalidOperationException; any other exception from
                ' Export or Save leaves the method with fileext still empty.
                Try
                    ' ACIS output is fixed at version 17.0, while the other formats pass
                    ' acversion, which is Nothing. ChangeExtension swaps only the last extension,
                    ' e.g. C:\Parts\Block.scdoc becomes C:\Parts\Block.sat.
                    window.Document.Export(SpaceClaim.Api.V4.DocumentExportFormat.SAT, IO.Path.ChangeExtension(window.Document.Path, "sat"), AcisVersion.Version_17_0)
                    ' Set only after Export returns, so a failed export never records an
                    ' extension for a file that was not written.
                    fileext = "sat"
                Catch ex As InvalidOperationException
                    MsgBox(ex.Message, vbCritical)
                End Try
            Case "Step (*.stp)"
                Try
                    window.Document.Export(SpaceClaim.Api.V4.DocumentExportFormat.STEP, IO.Path.ChangeExtension(window.Document.Path, "stp"), acversion)
                    fileext = "stp"
                Catch ex As InvalidOperationException
                    MsgBox(ex.Message, vbCritical)
                End Try
            Case "Parasolid (*.X_T)"
                Try
                    window.Document.Export(SpaceClaim.Api.V4.DocumentExportFormat.Parasolid, IO.Path.ChangeExtension(window.Document.Path, "X_T"), acversion)
                    fileext = "X_T"
                Catch ex As InvalidOperationException
                    MsgBox(ex.Message, vbCritical)
                End Try
            Case "SpaceClaim (*.scdoc)"
                Try
                    ' No export happens for the native format: the document is saved in place and
                    ' fileext becomes scdoc, so the path OpenEC builds is the document's own path.
                    window.Document.Save()
                    fileext = "scdoc"
                Catch ex As InvalidOperationException
                    MsgBox(ex.Message, vbCritical)
                End Try
        End Select
    End Sub
#End Region
End Class
