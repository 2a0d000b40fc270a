''' <summary>
''' Pairs a serial string with its key; both fields are public.
''' </summary>
Friend Structure License
    Dim serial As String
    Dim key As String
End Structure
