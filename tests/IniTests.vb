Imports NorveTec.Ini

''' <summary>
''' Each test gets a new instance of this class, so every test works in its own freshly created
''' random folder under the temp path. Dispose deletes that folder with everything in it, including
''' any file a test saved there.
''' </summary>
Public Class IniTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _file As String = Path.Combine(_dir, "test.ini")

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>
    ''' Joins the lines with Environment.NewLine and also ends with one, so expected text matches
    ''' the saved files line for line: Lines("a", "b") gives "a" &amp; NewLine &amp; "b" &amp;
    ''' NewLine.
    ''' </summary>
    Private Shared Function Lines(ParamArray text() As String) As String
        Return String.Join(Environment.NewLine, text) & Environment.NewLine
    End Function

    <Fact>
    Public Sub LoadsFromFileStringAndStream()
        ' The data has a key before any section, a comment, padding around a key and value, an
        ' empty value, a value containing "=", and two section headers that differ only by case.
        ' Together these leave exactly three sections: Main, Other and b.
        Dim data As String = Lines("orphan=1", "; comment", "[Main]", " Width = 320 ", "empty=", "a=b=c",
                                   "[Other]", "x=1", "[OTHER]", "y=2", "[b]", "z=1")
        System.IO.File.WriteAllText(_file, data)
        Dim fromString As New NorveTec.Ini.File
        fromString.LoadData(data)
        Dim fromStream As NorveTec.Ini.File
        Using stream As New MemoryStream(Text.Encoding.UTF8.GetBytes(data))
            fromStream = New NorveTec.Ini.File(stream)
        End Using

        ' The same assertions run on all three load routes: the path constructor, LoadData and the
        ' stream constructor.
        For Each ini As NorveTec.Ini.File In {New NorveTec.Ini.File(_file), fromString, fromStream}
            Assert.Equal(3, ini.Sections.Count)
            ' Keys keep the case and order they were written in, while section and key lookups
            ' ignore case.
            Assert.Equal({"Width", "empty", "a"}, ini("MAIN").Keys)
            Assert.Equal("320", ini("main")("width"))
            Assert.Equal("", ini("Main")("empty"))
            ' Only the first "=" splits the line, so the rest, "b=c", is the value.
            Assert.Equal("b=c", ini("Main")("a"))
            ' The later [OTHER] replaces the earlier [Other] rather than merging with it, so only
            ' "y" is left.
            Assert.Equal({"y"}, ini("Other").Keys)
            Assert.Equal("1", ini("b")("z"))
        Next

        ' Loading a path that does not exist is asserted to leave the loaded content untouched.
        fromString.LoadFile(Path.Combine(_dir, "missing.ini"))
        Assert.Equal(3, fromString.Sections.Count)
    End Sub

    <Fact>
    Public Sub TypedValuesReadWriteAndRemove()
        Dim s As New Section

        s.IntegerValue("i") = 7
        Assert.Equal("7", s("i"))
        ' "2.5" reads back as the integer 2, and text that is not a number reads as Nothing, in
        ' which case IntegerValueNoNull returns its fallback.
        s("i") = "2.5"
        Assert.Equal(2, s.IntegerValue("i"))
        s("i") = "abc"
        Assert.Null(s.IntegerValue("i"))
        Assert.Equal(9, s.IntegerValueNoNull("i", 9))

        ' 3000000000 is above Integer.MaxValue (2147483647), so only LongValue can read it back,
        ' and IntegerValue gives Nothing.
        s.LongValue("l") = 3000000000L
        Assert.Equal(3000000000L, s.LongValue("l"))
        Assert.Null(s.IntegerValue("l"))
        Assert.Equal(5L, s.LongValueNoNull("missing", 5))

        s.Add("b", True)
        Assert.Equal("1", s("b"))
        ' Booleans are written as "1" and "0", but any stored text such as "5" is asserted to read
        ' as True.
        s("b") = "5"
        Assert.True(s.BooleanValue("b"))
        s.BooleanValue("b") = False
        Assert.Equal("0", s("b"))
        Assert.True(s.BooleanValueNoNull("missing", True))
        Assert.Equal("none", s.StringValueNoNull("missing", "none"))

        s.Add("Key", "1")
        ' Adding a key that differs only in case overwrites the first one instead of adding a
        ' second key.
        s.Add("KEY", "2")
        Assert.Equal("2", s("key"))

        ' Setting a value to Nothing, typed or as a string, removes the key.
        s.IntegerValue("i") = Nothing
        s.LongValue("l") = Nothing
        s.BooleanValue("b") = Nothing
        s("Key") = Nothing
        Assert.Empty(s.Keys)
    End Sub

    <Fact>
    Public Sub SectionsAddRemoveClearAndNoNull()
        Dim ini As New NorveTec.Ini.File

        Assert.True(ini.AddSection("Main"))
        ' The duplicate is refused case-insensitively, and the section keeps its first spelling,
        ' "Main".
        Assert.False(ini.AddSection("MAIN"))
        Dim main As Section = ini("main")
        main("k") = "v"
        Assert.Equal("Main", main.Name)

        ' For a missing name, SectionNoNull returns a section that is not attached to the file, so
        ' writes to it never show up in ini. For an existing name it returns the same object as
        ' the indexer.
        Dim loose As Section = ini.SectionNoNull("missing")
        loose("k") = "v"
        Assert.Null(ini("missing"))
        Assert.Same(main, ini.SectionNoNull("Main"))

        Assert.True(ini.RemoveSection("MAIN"))
        Assert.False(ini.RemoveSection("Main"))

        ini.AddSection("Main")
        ini.AddSection("Other")
        Dim held As Section = ini("Other")
        held("k") = "v"
        ' Clear also empties Section objects that callers still hold.
        ini.Clear()
        Assert.Empty(ini.Sections)
        Assert.Empty(held.Keys)
    End Sub

    <Fact>
    Public Sub GetINIStringAndPlainSave()
        Dim ini As New NorveTec.Ini.File
        ini.AddSection("A")
        ini("A")("k") = "v"
        ini.AddSection("B")
        ' Each key is written as "key = value", and every section ends with a blank line, even a
        ' section with no keys.
        Dim expected As String = Lines("[A]", "k = v", "", "[B]", "")

        Assert.Equal(expected, ini.GetINIString())
        Using stream As New MemoryStream
            ini.Save(stream)
            Assert.Equal(expected, New StreamReader(New MemoryStream(stream.ToArray())).ReadToEnd())
        End Using
        ' A plain Save replaces the old file completely: its comment, the unknown section [Z] and
        ' the stale keys are all gone.
        System.IO.File.WriteAllText(_file, Lines("; gone", "[Z]", "q=1", "[A]", "k=old", "x=1", "y=2"))
        ini.Save(_file)
        Assert.Equal(expected, System.IO.File.ReadAllText(_file))
    End Sub

    <Fact>
    Public Sub SaveKeepingCommentsMergesIntoTheFile()
        ' Saving with comments kept merges into the file. It keeps "; top" and the header [MAIN]
        ' as written, rewrites the values, inserts new keys after a section's last key, drops keys
        ' that are missing in memory (Old), and appends new sections at the end after a blank
        ' line.
        System.IO.File.WriteAllText(_file, Lines("; top", "[MAIN]", "Width = 320", "Old=1", "", "[Other]", "x=1", "", "[c]", "w=1"))
        Dim ini As New NorveTec.Ini.File
        ini.AddSection("Main")
        ini("Main")("Width") = "640"
        ini("Main")("Depth") = "24"
        ini.AddSection("Other")
        ini("Other")("x") = "1"
        ini("Other")("y") = "2"
        ini.AddSection("New")
        ini("New")("z") = "3"
        ini.AddSection("c")
        ini("c")("w") = "2"

        ini.Save(_file, True)

        Assert.Equal(Lines("; top", "[MAIN]", "Width = 640", "Depth = 24", "", "[Other]", "x = 1", "y = 2", "", "[c]", "w = 2", "", "[New]", "z = 3"),
                     System.IO.File.ReadAllText(_file))
        ' The save leaves no temporary or extra file in the folder.
        Assert.Equal({_file}, Directory.GetFiles(_dir))
    End Sub

End Class
