''' <summary>
''' One INI section. Keys ignore case (ordinal) and every value is kept as text; the typed accessors
''' convert on each read and write.
''' </summary>
Public Class Section

    Private _name As String = ""

    ''' <summary>
    ''' Each value carries a flag that File.Save uses to mark keys already written.
    ''' </summary>
    Private _valuePair As Dictionary(Of String, ValueTristate)

    Sub New()
        _valuePair = New Dictionary(Of String, ValueTristate)(StringComparer.OrdinalIgnoreCase)
    End Sub

    ''' <summary>
    ''' Internal member to set the name when building a section
    ''' </summary>
    ''' <param name="newname"></param>
    ''' <remarks></remarks>
    Friend Sub SetName(ByVal newname As String)
        _name = newname
    End Sub

    ''' <summary>
    ''' The name of this section. The name can be recycled between saves
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' Empties this section of all the key/value pairs
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        _valuePair.Clear()
    End Sub

    ''' <summary>
    ''' Adds a string value to this section
    ''' </summary>
    ''' <param name="key">The key used to access the value to be added
    ''' Any old key/value pair is removed and replaced with this method</param>
    ''' <param name="value">The value for the given key</param>
    ''' <remarks></remarks>
    Public Sub Add(key As String, value As String)
        If _valuePair.ContainsKey(key) Then
            ' Replacing keeps the key's first casing, which is what Save writes, and keeps its
            ' written flag. Nothing is stored as "", so Add never removes a key.
            _valuePair(key).Value = IIf(value Is Nothing, "", value)
        Else
            Dim insert As New ValueTristate
            insert.Value = IIf(value Is Nothing, "", value)

            _valuePair.Add(key, insert)
        End If
    End Sub

    ''' <summary>
    ''' Adds an integer value to this section with the given key
    ''' </summary>
    ''' <param name="key">The key used to access the value to be added
    ''' Any old key/value pair is removed and replaced with this method</param>
    ''' <param name="value">The integer value to add to this section</param>
    ''' <remarks></remarks>
    Sub Add(key As String, value As Integer)
        Me.Add(key, value.ToString)
    End Sub

    ''' <summary>
    ''' Adds a long value to this section with the given key
    ''' </summary>
    ''' <param name="key">The key used to access the value to be added
    ''' Any old key/value pair is removed and replaced with this method</param>
    ''' <param name="value">The long value to add to this section</param>
    ''' <remarks></remarks>
    Sub Add(key As String, value As Long)
        Me.Add(key, value.ToString)
    End Sub

    ''' <summary>
    ''' Adds a boolean value to this section with the given key
    ''' </summary>
    ''' <param name="key">The key used to access the value to be added
    ''' Any old key/value pair is removed and replaced with this method</param>
    ''' <param name="value">The boolean value to add to this section</param>
    ''' <remarks></remarks>
    Sub Add(key As String, value As Boolean)
        If value Then
            ' Booleans are stored as "1" and "0", which BooleanValue reads back through
            ' IntegerValue.
            Me.Add(key, "1")
        Else
            Me.Add(key, "0")
        End If
    End Sub

    ''' <summary>
    ''' Remove value from a section
    ''' </summary>
    ''' <param name="key">Key of key/value pair to remove from the section</param>
    ''' <returns>True if key/value pair was removed, false if it didn't exist</returns>
    ''' <remarks></remarks>
    Public Function Remove(key As String) As Boolean
        Return _valuePair.Remove(key)
    End Function

    ''' <summary>
    ''' Returns all the keys inside this section
    ''' </summary>
    ReadOnly Property Keys() As String()
        Get
            ' A copy of the keys, so callers can remove or set keys while looping over it.
            Return _valuePair.Keys.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Returns the string value for a given key or Nothing if the string value doesn't exist
    ''' </summary>
    ''' <value>The key to look for inside this section</value>
    ''' <returns>A string containing the value if found or Nothing if not</returns>
    ''' <remarks></remarks>
    Default Property StringValue(key As String) As String
        Get
            If _valuePair.ContainsKey(key) Then
                Return _valuePair(key).Value
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            If _valuePair.ContainsKey(key) Then
                If value IsNot Nothing Then
                    _valuePair(key).Value = value
                Else
                    ' Setting Nothing on an existing key removes it.
                    Me.Remove(key)
                End If
            ElseIf value IsNot Nothing Then
                Me.Add(key, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the string value for a given key or the given default value
    ''' </summary>
    ''' <param name="key">The key to return the value for</param>
    ''' <param name="defaultValue">The default value to return
    ''' if no value exists in this section</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property StringValueNoNull(key As String, Optional defaultValue As String = "") As String
        Get
            ' Unlike StringValue, a missing key yields defaultValue; a key with an empty value
            ' still returns "".
            If _valuePair.ContainsKey(key) Then
                Return _valuePair(key).Value
            Else
                Return defaultValue
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the integer value for a given key or Nothing if the value is not found
    ''' </summary>
    ''' <value>The key to look for</value>
    ''' <returns>An integer containing the value if one is found or Nothing if
    ''' the value in the given key is not a valid integer or the key is not
    ''' present within the section</returns>
    ''' <remarks></remarks>
    Property IntegerValue(key As String) As Integer?
        Get
            If _valuePair.ContainsKey(key) Then
                Try
                    ' VB conversion: "7" gives 7 and fractional text is rounded to even, so "2.5"
                    ' gives 2. Text that is empty, not numeric or outside Integer range throws,
                    ' and that becomes Nothing.
                    Return CInt(_valuePair(key).Value)
                Catch
                End Try
            End If

            Return Nothing
        End Get
        Set(value As Integer?)
            If _valuePair.ContainsKey(key) Then
                ' Nothing removes the key; a number replaces the stored text.
                If value.HasValue Then
                    _valuePair(key).Value = value.ToString
                Else
                    Me.Remove(key)
                End If
            Else
                If value.HasValue Then
                    Me.Add(key, value.Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the integer value for a given key or a given default value if the value
    ''' is either not present in this section or the value doesn't represent an
    ''' integer
    ''' </summary>
    ''' <param name="key">The key to look for</param>
    ''' <param name="defaultValue">The default value to return</param>
    ''' <value></value>
    ''' <returns>The value of the key or the default value</returns>
    ''' <remarks></remarks>
    ReadOnly Property IntegerValueNoNull(key As String, Optional defaultValue As Integer = 0) As Integer
        Get
            ' A stored value that does not parse as an integer also yields defaultValue, not only
            ' a missing key.
            Dim i As Integer? = IntegerValue(key)

            If i.HasValue Then
                Return i
            Else
                Return defaultValue
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the long value for a given key or Nothing if the value is not found
    ''' </summary>
    ''' <value>The key to look for</value>
    ''' <returns>A long containing the value if one is found or Nothing if
    ''' the value in the given key is not a valid long or the key is not
    ''' present within the section</returns>
    ''' <remarks></remarks>
    Property LongValue(key As String) As Long?
        Get
            If _valuePair.ContainsKey(key) Then
                Try
                    ' Same conversion as IntegerValue but with Long range, so "3000000000" reads
                    ' here yet gives Nothing from IntegerValue.
                    Return CLng(_valuePair(key).Value)
                Catch
                End Try
            End If

            Return Nothing
        End Get
        Set(value As Long?)
            If _valuePair.ContainsKey(key) Then
                If value.HasValue Then
                    _valuePair(key).Value = value.ToString
                Else
                    Me.Remove(key)
                End If
            Else
                If value.HasValue Then
                    Me.Add(key, value.Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the long value for a given key or a given default value if the value
    ''' is either not present in this section or the value doesn't represent an
    ''' long
    ''' </summary>
    ''' <param name="key">The key to look for</param>
    ''' <param name="defaultValue">The default value to return</param>
    ''' <value></value>
    ''' <returns>The value of the key or the default value</returns>
    ''' <remarks></remarks>
    ReadOnly Property LongValueNoNull(key As String, Optional defaultValue As Long = 0) As Long
        Get
            Dim i As Long? = LongValue(key)

            If i.HasValue Then
                Return i
            Else
                Return defaultValue
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the boolean value for a given key or Nothing if the value is not found
    ''' </summary>
    ''' <value>The key to look for</value>
    ''' <returns>A boolean containing the value if one is found or Nothing if
    ''' the value in the given key is not a valid integer or the key is not
    ''' present within the section</returns>
    ''' <remarks></remarks>
    Property BooleanValue(key As String) As Boolean?
        Get
            Dim i As Integer? = IntegerValue(key)

            If i.HasValue Then
                ' 0 is False and any other integer, such as -1 or 5, is True. Text that is not an
                ' integer gives Nothing.
                If i = 0 Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return Nothing
            End If
        End Get
        Set(value As Boolean?)
            If _valuePair.ContainsKey(key) Then
                If value.HasValue Then
                    If value Then
                        ' Written as "1" or "0", the same form Add(Boolean) uses.
                        _valuePair(key).Value = "1"
                    Else
                        _valuePair(key).Value = "0"
                    End If
                Else
                    Me.Remove(key)
                End If
            Else
                If value.HasValue Then
                    Me.Add(key, value.Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the integer value for a given key or nothing (false) if the value
    ''' is either not present in this section or the value doesn't represent an
    ''' integer
    ''' </summary>
    ''' <param name="key">The key to look for</param>
    ''' <param name="defaultValue">The default value to return</param>
    ''' <value></value>
    ''' <returns>The value of the key or the default value</returns>
    ''' <remarks></remarks>
    ReadOnly Property BooleanValueNoNull(key As String, Optional defaultValue As Boolean = False) As Boolean
        Get
            Dim i As Boolean? = BooleanValue(key)

            If i.HasValue Then
                Return i
            Else
                Return defaultValue
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns true if the given key exists within this section
    ''' </summary>
    ''' <value>The key to look for</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ContainsKey(key As String)
        Get
            Return _valuePair.ContainsKey(key)
        End Get
    End Property

    Friend Property TriStateValue(key As String) As Boolean
        Get
            ' Throws KeyNotFoundException for a missing key; File.Save only passes keys taken from
            ' Keys.
            Return _valuePair(key).Tristate
        End Get
        Set
            _valuePair(key).Tristate = Value
        End Set
    End Property

    ''' <summary>
    ''' A value paired with the written flag that File.Save resets before merging and sets as lines
    ''' are written.
    ''' </summary>
    Friend Class ValueTristate
        Private _value As String
        Private _tristate As Boolean

        Public Sub New()
            _value = String.Empty
            _tristate = False
        End Sub

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        Public Property Tristate() As Boolean
            Get
                Return _tristate
            End Get
            Set(ByVal value As Boolean)
                _tristate = value
            End Set
        End Property
    End Class
End Class

''' <summary>
''' Equality and hashing both follow current-culture case rules, so names equal ignoring case also
''' hash alike, which the dictionary needs. Section keys use ordinal ignore-case instead.
''' </summary>
Public Class StringComparerCaseInsensitive
    Implements IEqualityComparer(Of String)

    Public Overloads Function Equals(ByVal x As String, ByVal y As String) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of String).Equals
        Return String.Compare(x, y, True) = 0
    End Function

    Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements System.Collections.Generic.IEqualityComparer(Of String).GetHashCode
        Return obj.ToLower.GetHashCode
    End Function

End Class
