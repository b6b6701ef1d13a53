' Updater stand-in: records the argument it was started with and the time in DorreTraDwdNewVer.log beside itself, then ends.
Module Updater
    Sub Main(args As String())
        ' Started as "folder\DorreTraDwdNewVer.exe" under Mono, the base directory stops at the last "/",
        ' so the folder is taken from the exe's own path.
        Dim folder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, Path.DirectorySeparatorChar))
        File.AppendAllText(Path.Combine(folder, "DorreTraDwdNewVer.log"),
                           String.Join(" ", args) & vbTab & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & Environment.NewLine)
    End Sub
End Module
