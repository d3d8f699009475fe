Imports System.IO
Imports System.Text

Public Class File

    ' We need a set of case-insensitive string keys for the dictionary

    Private _sections As Dictionary(Of String, Section)

    Sub New()
        ' Section names match ignoring case, so "[Main]" and "[main]" are one section.
        _sections = New Dictionary(Of String, Section)(New StringComparerCaseInsensitive)
    End Sub

    Sub New(filename As String)
        Me.New()
        LoadFile(filename)
    End Sub

    Sub New(data As Stream)
        Me.New()
        LoadData(data)
    End Sub

    ''' <summary>
    ''' Parses INI data from a given string into this data-type.
    ''' If this datatype already contains data then nothing will be deleted.
    ''' </summary>
    ''' <param name="data">String containing the INI data to load.</param>
    Sub LoadData(data As String)
        Dim tr As New StringReader(data)
        LoadData(tr)
    End Sub

    ''' <summary>
    ''' Parses INI data from a given string into this data-type.
    ''' If this datatype already contains data then nothing will be deleted.
    ''' </summary>
    ''' <param name="data">A stream containing the INI data to load. Deafults to UTF8 unless a BOM is found.</param>
    Sub LoadData(data As Stream)
        ' The encoding comes from a byte order mark when one is present, otherwise UTF-8. The
        ' reader is not closed, so the stream stays open for the caller.
        Dim tr As New StreamReader(data, True)
        LoadData(tr)
    End Sub

    ''' <summary>
    ''' Parses INI data from a given reader into this data-type.
    ''' If this datatype already contains data then nothing will be deleted.
    ''' </summary>
    ''' <param name="tr">A TextReader object containing the INI data to load.</param>
    Sub LoadData(tr As TextReader)
        ' The current section of the INI file being parsed - blank if none
        Dim currentSection As Section = Nothing

        ' Loop though each line in the INI file
        Do While tr.Peek > -1
            ' Trim the line to get rid of unwanted whitespace
            ' And make life simpler by reading the entire line
            Dim s As String = tr.ReadLine.Trim

            ' Only process if we have at least one character
            If s.Length > 0 Then

                If s.Chars(0) = ";"c Then
                    ' If the line starts with ; then it's a comment
                    ' So just skip to the next iteration
                ElseIf s.Chars(0) = "["c Then
                    ' A section header - find the end of it and take the stuff in between as the section ID
                    Dim rb As Integer = s.IndexOf("]"c)
                    ' Needs at least one character before ']': "[a]" gives rb = 2, while "[]" is
                    ' ignored and the keys after it go to the previous section.
                    If rb > 1 Then
                        ' Indicate a new section object
                        currentSection = New Section
                        ' Everything between the brackets, trimmed; text after ']' is ignored. For
                        ' "[ main ] x", rb = 7 and the name is "main".
                        currentSection.SetName(s.Substring(1, rb - 1).Trim)

                        ' Remove any already existing sections with the same name just added
                        If _sections.ContainsKey(currentSection.Name) Then
                            ' A repeated header, in any case, starts the section afresh. Keys read
                            ' earlier under that name are discarded, and so is a section of that
                            ' name held before loading.
                            _sections.Remove(currentSection.Name)
                        End If

                        ' Add the new section
                        _sections.Add(currentSection.Name, currentSection)
                    End If
                ElseIf currentSection IsNot Nothing Then
                    ' Look for the first equals; use this as the "key" for the
                    ' value to look up, trimming whitespace on either side. Lines before the
                    ' first section header belong to no section and are skipped.
                    Dim ep As Integer = s.IndexOf("=")
                    ' A line that starts with '=' or has no '=' is skipped. Only the first '='
                    ' splits, so "a=b=c" gives key "a" and value "b=c".
                    If ep > 0 AndAlso ep < s.Length - 1 Then
                        Dim key As String = s.Substring(0, ep).Trim
                        Dim value As String = s.Substring(ep + 1).Trim

                        currentSection.Add(key, value)
                    ElseIf ep = s.Length - 1 Then
                        ' This is effectively the same as a line with no "="
                        ' But a "key" without a "value" with an = appended
                        Dim key As String = s.Substring(0, ep).Trim
                        ' "key=" stores the key with an empty value.
                        currentSection.Add(key, "")
                    End If
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Parses INI data from a given file into this data-type.
    ''' If this datatype already contains data then nothing will be deleted.
    ''' </summary>
    ''' <param name="filename">A string containing the path of the INI file to load.</param>
    Sub LoadFile(filename As String)
        ' Just use a FileStream object wrapped around our required 
        ' file and pass it to the LoadData routine
        If System.IO.File.Exists(filename) Then
            ' Only reached when the file exists; a missing file leaves the held data unchanged and
            ' raises no error.
            Using f As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                LoadData(f)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Using the INIFile object we've built up, write the contents out
    ''' to the given file
    ''' </summary>
    Public Sub Save(filename As String, Optional preserveComments As Boolean = False)
        If preserveComments Then
            ' This is messy :-(
            Dim tempFilename As String = GetRandomNewFilename(filename)

            ' OpenOrCreate turns a missing target into an empty file, so the merge then writes
            ' every held section as new. FileShare.None keeps other processes out until both files
            ' are closed.
            Dim incomingFile As New FileStream(filename, FileMode.OpenOrCreate, FileAccess.Read, FileShare.None)
            Dim outgoingFile As FileStream
            Try
                outgoingFile = New FileStream(tempFilename, FileMode.Create, FileAccess.Write, FileShare.None)
            Catch
                incomingFile.Close()
                Throw
            End Try

            Dim tr As New StreamReader(incomingFile, True)
            ' The output is always UTF-8, whatever encoding the original used.
            Dim tw As New StreamWriter(outgoingFile, Encoding.UTF8)

            ' Flag to indicate that we're written the file OK
            Dim written As Boolean = False

            ' We need to keep a track of sections in the original file
            ' that aren't in our saved data
            Dim unsavedSections As New List(Of String)

            Try
                Dim currentSectionName As String = ""
                Dim needBlank As Boolean = False

                ' Every held section starts out unsaved and every key unwritten. A key's flag
                ' turns True once its line is written, which stops it being written a second time.
                For Each s As Section In _sections.Values
                    ' Lowercased because List.Remove compares exactly. Header names below are
                    ' lowercased the same way, so "[MAIN]" in the file matches a section held as
                    ' "Main".
                    unsavedSections.Add(s.Name.ToLower)

                    ' Set all tristates on this section to false
                    For Each k As String In s.Keys
                        s.TriStateValue(k) = False
                    Next
                Next

                Do While tr.Peek > -1
                    ' Get a line from the original file
                    Dim sOrig As String = tr.ReadLine

                    ' Trim it to strip whitespace
                    Dim s As String = sOrig.Trim


                    ' A blank line is held back in needBlank rather than written at once. Keys
                    ' appended at the end of a section, at the next header or at end of file, then
                    ' land directly under its last line and before the gap.
                    If s.Length = 0 Then
                        ' Empty line

                        ' Write a blank line to the output the flag is set
                        If needBlank Then tw.WriteLine()

                        needBlank = True
                    ElseIf s.Chars(0) = ";" Then
                        ' Comment in the original file

                        ' If the flag is set then output a new line
                        If needBlank Then
                            tw.WriteLine()
                            needBlank = False
                        End If

                        ' Write the untrimmed line to the file
                        tw.WriteLine(sOrig)
                    ElseIf s.Chars(0) = "["c Then
                        ' A section header

                        ' Save the old name, for a minute

                        Dim oldSectionName As String = currentSectionName

                        ' Find the end, capture everything between brackets
                        Dim rb As Integer = s.IndexOf("]"c)

                        ' Same rule as loading: a header needs at least one character before ']'.
                        ' "[]" is neither copied nor changes the current section.
                        If rb > 1 Then
                            ' Save the name of the new section, this is so that we can stuff 
                            ' any keys that haven't been saved back to this point in the
                            ' file. This could be savedname, or == "" to output stuff
                            ' at the top of the file

                            currentSectionName = s.Substring(1, rb - 1).Trim

                            ' We don't save this section, ha!
                            unsavedSections.Remove(currentSectionName.ToLower)

                            ' Save anything from the old section
                            If oldSectionName.Length > 0 Then
                                ' Keys of the previous section that had no line of their own in
                                ' the file are appended at its end, in the "key = value" form,
                                ' before the next header is written.
                                If _sections.ContainsKey(oldSectionName) Then
                                    Dim oldSection As Section = _sections(oldSectionName)
                                    For Each key As String In oldSection.Keys
                                        Dim value As String = oldSection.StringValue(key)


                                        If value IsNot Nothing AndAlso Not oldSection.TriStateValue(key) Then
                                            tw.WriteLine(key & " = " & value)
                                            oldSection.TriStateValue(key) = True
                                        End If
                                    Next
                                End If
                            End If

                            ' If we're not at the start of the file then we'll
                            ' need a separating blank line
                            If needBlank Then
                                tw.WriteLine()
                                needBlank = False
                            End If

                            ' Write out this header
                            tw.WriteLine(sOrig)
                        End If
                    Else
                        ' Might be a "key=value" line
                        If _sections.ContainsKey(currentSectionName) Then

                            ' Go ahead and output this line

                            If needBlank Then
                                tw.WriteLine()
                                needBlank = False
                            End If

                            Dim ep As Integer = sOrig.IndexOf("=")

                            ' Only lines with text after the first '=' are rewritten; other lines
                            ' inside a held section are not copied.
                            If ep > 0 AndAlso ep < sOrig.Length - 1 Then
                                Dim key As String = sOrig.Substring(0, ep).Trim

                                If _sections.ContainsKey(currentSectionName) Then
                                    Dim keySection As Section = _sections(currentSectionName)

                                    ' Look to see if the value exists in our saved data
                                    Dim value As String = keySection.StringValue(key)

                                    ' A key removed from the section has no value, so its line is
                                    ' dropped; that is how deletions reach the file. A kept line
                                    ' is rewritten as "key = value", so its original spacing is
                                    ' lost.
                                    If value IsNot Nothing Then
                                        tw.WriteLine(key & " = " & value)
                                        keySection.TriStateValue(key) = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop

                ' OK, just output everything else we've not output yet - the current section
                If _sections.ContainsKey(currentSectionName) Then
                    Dim currentSection As Section = _sections(currentSectionName)

                    If needBlank Then
                        tw.WriteLine()
                        needBlank = False
                    End If

                    For Each key As String In currentSection.Keys
                        Dim value As String = currentSection.StringValue(key)

                        If value IsNot Nothing AndAlso Not currentSection.TriStateValue(key) Then
                            tw.WriteLine(key & " = " & value)
                            currentSection.TriStateValue(key) = True
                        End If
                    Next
                End If

                ' Output any other unsaved sections
                For Each sname As String In unsavedSections
                    ' unsavedSections holds lowercase names, and the lookup still succeeds because
                    ' the dictionary ignores case. The header is written with the section's own
                    ' casing. Sections never met in the file are appended at the end, each after a
                    ' blank line.
                    If _sections.ContainsKey(sname) Then
                        Dim s As Section = _sections(sname)

                        tw.WriteLine()
                        tw.WriteLine("[" & s.Name & "]")

                        For Each key As String In s.Keys
                            Dim value As String = s.StringValue(key)
                            If value IsNot Nothing Then tw.WriteLine(key & " = " & value)
                        Next
                    End If
                Next

                ' We're done so we close the streams and then we 
                ' replace the original file with the new one

                tw.Flush()

                ' The writer was flushed above because only the FileStreams are closed, not the
                ' StreamWriter; without that flush its buffered text would be lost. Both files
                ' must be closed before the delete and move, as they were opened with
                ' FileShare.None.
                incomingFile.Close()
                outgoingFile.Close()

                ' Set before the delete so the Finally block does not close the streams a second
                ' time.
                written = True

                ' File.Move fails when the destination exists, so the original is deleted first.
                System.IO.File.Delete(filename)
                System.IO.File.Move(tempFilename, filename)

            Catch
                ' On any failure the temporary file is closed and removed, unless the original
                ' is already deleted and the temporary file holds the only copy; the exception
                ' is rethrown unchanged.
                Try
                    outgoingFile.Close()
                    If System.IO.File.Exists(tempFilename) AndAlso System.IO.File.Exists(filename) Then
                        System.IO.File.Delete(tempFilename)
                    End If
                Catch
                    ' do nothing
                End Try

                ' Just rethrow the exception
                Throw
            Finally
                If Not written Then
                    Try
                        incomingFile.Close()
                    Catch
                        ' Do nothing
                    End Try

                    Try
                        outgoingFile.Close()
                    Catch
                        ' Do nothing
                    End Try
                End If
            End Try
        Else
            ' No need for messing about with temporary files
            ' Just open the target and delete it :)
            Dim outgoingFile As New FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.None)
            Try
                ' Without preserveComments the file is truncated and rewritten from GetINIString,
                ' so comments and blank lines of the old file are lost.
                Save(outgoingFile)
            Finally
                Try
                    outgoingFile.Flush()
                    outgoingFile.Close()
                Catch
                    ' Do nothing
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Using the INIFile object we've built up, write the contents out
    ''' to the given datastream
    ''' </summary>
    Public Sub Save(data As Stream)
        ' OK, just take the value of INIString and write it out to the stream
        Dim w As New StreamWriter(data, Encoding.UTF8)

        w.Write(GetINIString)

        ' The writer is flushed but not closed, so the stream stays open for the caller to close.
        w.Flush()
    End Sub

    ''' <summary>
    ''' Build up the complete INI file as a string
    ''' </summary>
    ''' <value>The complete INI file as a string of all the different INI objects within
    ''' the base-class</value>
    ''' <remarks></remarks>
    Public Function GetINIString() As String
        ' Each section is written as its header, one "key = value" line per key, then a blank
        ' line. 512 is only a starting capacity.
        Dim sb As New StringBuilder(512)

        For Each pair As KeyValuePair(Of String, Section) In _sections
            sb.AppendLine("[" & pair.Key & "]")

            For Each key As String In pair.Value.Keys
                sb.AppendLine(key & " = " & pair.Value.StringValue(key))
            Next

            sb.AppendLine()
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Clear all of the sections within this file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Each section is emptied before the dictionary is cleared, so Section objects that
        ' callers still hold lose their keys too.
        For Each pair As KeyValuePair(Of String, Section) In _sections
            pair.Value.Clear()
        Next

        ' Now clear the sections
        _sections.Clear()
    End Sub

    ''' <summary>
    ''' Returns the named section
    ''' </summary>
    ''' <value>Name of the section to return</value>
    ''' <returns>Section object with the given name</returns>
    ''' <remarks></remarks>
    Default ReadOnly Property Section(sectionName As String) As Section
        Get
            If _sections.ContainsKey(sectionName) Then
                Return _sections(sectionName)
            Else
                ' Unknown names give Nothing; SectionNoNull avoids that.
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the named section, but if section doesn't exist then 
    ''' returns an empty (no variable set) section object
    ''' </summary>
    ''' <value>Name of the section to return</value>
    ''' <returns>Section object with the given name or a blank object if
    ''' the section doesn't exist</returns>
    ''' <remarks>Never returns Nothing, so always returns something that can
    ''' be invoked at with a method or property</remarks>
    ReadOnly Property SectionNoNull(sectionName As String) As Section
        Get
            If _sections.ContainsKey(sectionName) Then
                Dim sec As Section = _sections(sectionName)

                If sec IsNot Nothing Then
                    Return sec
                Else
                    Return New Section
                End If
            Else
                ' This new Section is not added to the file, so values set on it are never saved.
                Return New Section
            End If
        End Get
    End Property

    ''' <summary>
    ''' Just returns a collection of all the available sections
    ''' </summary>
    ''' <value>A collection of the available sections</value>
    ''' <remarks></remarks>
    ReadOnly Property Sections() As Dictionary(Of String, Section).ValueCollection
        Get
            ' A live view of the dictionary: adding or removing sections while enumerating it
            ' throws InvalidOperationException.
            Return _sections.Values
        End Get
    End Property

    ''' <summary>
    ''' Adds a new section
    ''' </summary>
    ''' <param name="sectionName">Name of the section to add</param>
    ''' <returns>True if the section was added, false if a section with that name
    ''' already existed</returns>
    ''' <remarks></remarks>
    Public Function AddSection(sectionName As String) As Boolean
        ' Matching ignores case; an existing section is left as it is and False is returned.
        If _sections.ContainsKey(sectionName) Then
            Return False
        Else
            Dim newSection As New Section
            newSection.SetName(sectionName)
            _sections.Add(sectionName, newSection)

            Return True
        End If
    End Function

    ''' <summary>
    ''' Removes a given section
    ''' </summary>
    ''' <param name="sectionName">Name of the section to remove</param>
    ''' <returns>True if the section was removed, false if a section with that name
    ''' didn't exist</returns>
    ''' <remarks></remarks>
    Public Function RemoveSection(sectionName As String) As Boolean
        If _sections.ContainsKey(sectionName) Then
            _sections.Remove(sectionName)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first of name.1, name.2, ... that does not exist yet, e.g. "a.ini.2" when
    ''' "a.ini.1" is taken.
    ''' </summary>
    Private Shared Function GetRandomNewFilename(name As String) As String
        ' Get a unique integer
        Dim imod As Integer = 1
        Dim testname As String

        Do
            testname = name & "." & imod.ToString

            imod += 1
        Loop While System.IO.File.Exists(testname)

        Return testname
    End Function

End Class
