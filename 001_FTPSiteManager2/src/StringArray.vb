Imports System.Collections

''' <summary>
'''   A simple class template, for parsing return strings
''' </summary>
Public Class StringArray
    Inherits ArrayList

    ''' <summary>
    ''' Breaks an input buffer into an arrayList, using newlines as breakpoints and discards surrounding terminators
    ''' </summary>
    ''' <param name="buff">Input buffer to split</param>
    Public Sub New( _
      ByVal buff As String)
        ' The buffer is split on line feed alone, and Trim then strips the CR of CRLF endings. A
        ' trailing newline adds an empty last entry, and an empty buffer yields one empty entry.
        Dim lines As String() = buff.Split(New Char(0) {ControlChars.Lf})

        For Each s As String In lines
            Me.Add(s.Trim)
        Next s

    End Sub ' New


    ''' <summary>
    ''' Search the array for a value containing the specified query, and return the index of the match.
    ''' Returns -1 if no match found.
    ''' </summary>
    ''' <param name="tag">Query to locate in the list, using partial string matches.</param>
    Public Function LocateTag( _
      ByVal tag As String) As Integer
        Return LocateTag(tag, 0)

    End Function ' LocateTag


    ''' <summary>
    ''' Search the array for a value containing the specified query, and return the index of the match.
    ''' Returns -1 if no match found.
    ''' </summary>
    ''' <param name="tag">Query to locate in the list, using partial string matches.</param>
    ''' <param name="start">Index to begin searching.</param>
    Public Function LocateTag( _
      ByVal tag As String, _
      ByVal start As Integer) As Integer

        ' The match is a case-insensitive substring test. A start at or past Count returns -1, and
        ' an empty tag matches the first line searched.
        For i As Integer = start To Count - 1

            Dim tagValue As String = Me.Item(i).ToString()
            If tagValue.ToUpper().Contains(tag.ToUpper()) Then
                Return i
            End If

        Next i

        Return -1

    End Function ' LocateTag


    ''' <summary>
    ''' Grab the value that follows the first colon of the specified line.
    ''' </summary>
    ''' <param name="tag">Line to parse, in the form name: value.</param>
    Public Function ParseValue( _
      ByVal tag As String) As String
        ' Only the first colon splits, so "Time: 10:30" gives "10:30". No colon gives "".
        Dim colonIndex As Integer = tag.IndexOf(":")
        If colonIndex = (-1) Then
            Return ""
        End If

        Dim value As String = tag.Substring(colonIndex + 1)
        ' Spaces, double quotes and commas are stripped from both ends, so ` "abc",` gives abc.
        value = value.Trim(New Char() {" "c, """"c, ","c})
        Return value

    End Function ' ParseValue

End Class ' StringArray
