''' <summary>
''' Usage: IniExample.exe file.ini [section key value]
''' Prints each section of the INI file with its keys and values. When a section, key and value
''' follow, sets that value, adding the section if it is missing, and saves with comments kept.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim filename As String = args(0)
        Dim ini As New NorveTec.Ini.File(filename)

        For Each section As NorveTec.Ini.Section In ini.Sections
            Console.WriteLine("[" & section.Name & "]")
            For Each key As String In section.Keys
                Console.WriteLine(key & " = " & section.StringValue(key))
            Next
        Next

        If args.Length >= 4 Then
            ini.AddSection(args(1))
            ini.Section(args(1)).StringValue(args(2)) = args(3)
            ini.Save(filename, True)
        End If
    End Sub

End Module
