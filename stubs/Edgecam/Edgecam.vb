' Stand-in for the CAM program Edgecam, not the program itself. Its install folder is the one above its own cam folder.
' "edgecam.exe /install <version>" registers that folder where the add-in looks for an Edgecam of that version;
' "edgecam.exe <file>" appends to edgecam.log in the install folder the file it was asked to open and its first line.
Imports Microsoft.Win32

Module Edgecam

    Sub Main(args As String())
        ' Started as "<install>\cam\edgecam.exe", the path may still hold backslashes.
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim install As String = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(exe))
        If args.Length = 2 AndAlso args(0) = "/install" Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Planit\EdgeCAM\" & args(1) & "\Installation", "", install)
        ElseIf args.Length = 1 Then
            Dim content As String = If(IO.File.Exists(args(0)), IO.File.ReadLines(args(0)).FirstOrDefault(), "(missing)")
            IO.File.AppendAllText(IO.Path.Combine(install, "edgecam.log"), "opened " & args(0) & ": " & content & Environment.NewLine)
        End If
    End Sub

End Module
