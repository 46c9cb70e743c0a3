''' <summary>
''' Splits a text line into successive fields. Callers keep a 1-based position Loc and pass it ByRef
''' on each call; every call returns the next field and moves Loc past it. The comma and space
''' variants both delegate to KspGetField_byDELIM, which trims trailing control characters, handles
''' double-quoted fields, and returns an empty string once Loc passes the end of the line.
''' </summary>
Module KSPGETFIELDCOMMON

    'カンマ区切りの次の項目
    Public Function KspGetField(ByRef Loc As Integer, ByVal lin As String) As String
        Return KspGetField_byDELIM(Loc, lin, ",")
    End Function

    'スペース区切りの次の項目
    Public Function KspGetField_Space(ByRef Loc As Integer, ByVal lin As String) As String
        Return KspGetField_byDELIM(Loc, lin, " ")
    End Function

    Public Function KspGetField_byDELIM(ByRef Loc As Integer, ByVal lin As String, ByVal sDELIM As String) As String
        '10.07.31 intialize

        'var Loc Unit first number in KineField
        'unt sDELIM word delimeter
        'var lreturn string of result

        Dim Loc2 As Integer
        Dim Loc3 As Integer
        Dim Length As Integer
        Dim lreturn As String = ""

        'find end of line
        Length = lin.Length
        ' Trailing characters below ASCII 32, such as CR or LF, are left out of Length so a line
        ' ending never becomes part of the last field.
        While (Length > 0)
            If Asc(lin.Substring(Length - 1, 1)) >= 32 Then
                Exit While
            End If
            Length -= 1
        End While

        KspGetField_byDELIM = ""



        'Loc is found in problem definiton menu
        'Loc is increased as fields are obtained
        If Loc > Length Then
            Exit Function
        End If

        ' error 1 return
        Loc2 = InStr(Loc, lin, sDELIM, CompareMethod.Binary)
        If Loc2 < 1 Then Loc2 = Length + 1
        ' A delimiter right at Loc means an empty field, so the function returns "" and steps Loc
        ' past that delimiter.
        If Loc2 = Loc Then
            Loc = Loc + 1
            Exit Function
        End If

        'search for the first occurrence of the remark delimiter in stream
        Loc3 = InStr(Loc, lin, Chr(&H22), CompareMethod.Binary)
        If (Loc2 = Loc3 + 1) Then
            Loc = Loc2 + 1
            Return ""
        End If

        ' A quote before the delimiter starts a quoted field. For 12,"a,b",x with Loc=4, Loc3
        ' becomes 5 and the closing quote is at 8, so "a,b" is returned and Loc lands on 10, just
        ' after the comma.
        If ((Loc3 >= Loc) And (Loc3 <= Loc2)) Then
            Loc3 = Loc3 + 1
            If (Loc3 <= Length) Then
                'search for the match terminating delimiter
                Loc2 = InStr(Loc3, lin, Chr(&H22), CompareMethod.Binary)
                If Loc2 = Loc3 Then lreturn = ""
                If (Loc2 >= Loc3) Then

                    lreturn = Mid$(lin, Loc3, Loc2 - Loc3)
                    Loc = Loc2 + 1
                    Loc2 = InStr(Loc, lin, sDELIM, CompareMethod.Binary)
                Else
                    Loc2 = InStr(Loc3, lin, ",", CompareMethod.Binary)
                    If Loc2 > 0 Then
                        lreturn = Mid$(lin, Loc3, Loc2 - Loc3)
                        Loc = Loc2 + 1
                        Return lreturn
                    End If
                    Loc2 = Length
                    lreturn = Mid$(lin, Loc3, Loc2 - Loc3 + 1)
                    Loc = Loc2 + 1
                    Return lreturn
                End If

                If (Loc2 > 0) Then
                    Loc = Loc2 + 1
                Else
                    Loc = Length + 1
                End If

            End If
            Return lreturn
        End If

        ' For an unquoted field, the text runs up to the delimiter, or up to Length when no
        ' delimiter remains.
        If Loc2 > Loc Then
            lreturn = Mid$(lin, Loc, Loc2 - Loc)
            Loc = Loc2 + 1
            Return lreturn
        End If
        Loc2 = Length
        lreturn = Mid$(lin, Loc, Loc2 - Loc + 1)
        Loc = Loc2 + 1
        Return lreturn


    End Function


End Module
