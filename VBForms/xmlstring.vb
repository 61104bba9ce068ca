Public Class XMLString

    Public Shared Function Parse(ByVal Response As String, ByVal Element As String) As String

        ' Any error, such as a missing closing tag giving Mid a negative length, returns an empty
        ' string.
        On Error GoTo l0

        'INPUTS:    response, string, element, string 
        'RETURN:    substring encased in element tags
        'LIMITS:    1. if searching the value of elments 'q' and 'a' XMLString(XMLString("allthethings",'a'),'q')
        '              is the only way to do it.  And you have to change both values if you change either one.  Also,
        '              parse doesn't know how to find q or a by itself, because it just looks for beginning/ending tags
        '           2. If multiple copies of the element exist, only the first respons is returned
        '           3. If one tag is contained within another tag with the same value, only the first instance is returned.
        '           4. If elements are crossed (i.e. <q>blah<a>blah 2</q>blah 3</a> only blah blah 2 is returned

        Dim s As String
        Dim I As Integer, J As Integer

        If Len(Response) > 0 Then
            ' Only the exact bare tag matches; a tag with attributes is not found.
            s = "<" & Element & ">"
            I = InStr(Response, s)
            If I = 0 Then
                Parse = ""
            Else
                I = I + Len(s)
                s = "</" & Element & ">"
                J = InStr(I, Response, s)
                Parse = Mid(Response, I, J - I)
            End If
        Else
            Parse = ""
        End If

        Exit Function

l0:
        Parse = ""

    End Function
End Class
