''' <summary>
''' Helpers for text held as delimited strings, mostly fields split by Chr(6) inside records split
''' by vbVerticalTab or vbTab. getoke, deltoke, reptoke and MoveToke read, delete, replace and
''' reorder 1-based fields, and Agraph, BuildConString, CheckSIDSetup, Cmbook and others build on
''' them. The keypress filters return either the key code or 12 (or True/False), so a caller can
''' accept or drop a typed character. Other routines format numbers, phone text and SQL dates, do
''' Decimal arithmetic on strings, encode text as padded character codes and detect a Program Files
''' (x86) folder. Shared state is limited to getoke2's Static split cache, which needs a call with
''' new1 True first, and the cached result of checkBitInstalled.
''' </summary>
Module cuscom
    ''' <summary>
    ''' Returns True when UBound succeeds on the argument, so any value that is not an array, or
    ''' that raises on UBound, gives False. Resume Next turns the failure into the Err.Number test,
    ''' and Err.Clear leaves no error for the caller.
    ''' </summary>
    Function Array_Check(ByRef arrayvar) As Boolean
        On Error Resume Next
        Dim size As Integer
        size = UBound(arrayvar)
        If Err.Number <> 0 Then
            Array_Check = False
        Else
            Array_Check = True
        End If
        Err.Clear()
    End Function
    ''' <summary>
    ''' Rnd is in [0,1), so the scaled Int lands in 0..High-Low and the result covers Low to High
    ''' inclusive. With Low 1 and High 6, Int(6*Rnd) is 0 to 5, giving 1 to 6.
    ''' </summary>
    Function Rand(ByVal Low As Integer, ByVal High As Integer) As Integer
        Rand = Int((High - Low + 1) * Rnd()) + Low
    End Function
    ''' <summary>
    ''' Appends newdata to data with the separator between them and returns the joined text. Because
    ''' data is ByRef, the caller's variable grows too, so repeated calls build a list. An empty
    ''' newdata leaves data as it was, and an empty data gets no leading separator.
    ''' </summary>
    Function formatHolder(ByRef data As String, ByRef newdata As String, ByRef seperator As String) As String
        If newdata = "" Then
            formatHolder = data
        Else
            If data <> "" Then
                data = data & seperator & newdata
            Else
                data = newdata
            End If
            formatHolder = data
        End If
    End Function
    ''' <summary>
    ''' Returns the value as text, or "" when it is empty or when assigning it to a String raises an
    ''' error. Resume Next carries on after a failed assignment, so Err.Number is checked before the
    ''' copy is returned.
    ''' </summary>
    Function nonull(ByRef data) As String
        On Error Resume Next

        Err.Clear()
        Dim ndata As String
        ndata = data
        If ndata <> "" Then
            If Err.Number = 0 Then
                nonull = ndata
                Exit Function
            End If
        End If
        nonull = ""
        Err.Clear()
    End Function
    ''' <summary>
    ''' Same pattern as nonull, but it compares data directly and falls back to "0", so callers get
    ''' number-like text for empty fields. If the comparison itself raises, the inner Err.Number
    ''' test keeps that value from being returned.
    ''' </summary>
    Function nonull0(ByRef data) As String
        On Error Resume Next

        Err.Clear()


        If data <> "" Then
            If Err.Number = 0 Then
                nonull0 = data
                Exit Function
            End If
        End If
        nonull0 = "0"
        Err.Clear()
    End Function

    ''' <summary>
    ''' Reads 1-based field TokeNUM of data split on toke, or returns the field count when TokeNUM
    ''' is 0. Empty data returns 0. Data without the delimiter counts as one field: it returns the
    ''' whole text for any nonzero TokeNUM and 1 for a count. The count comes back as a string from
    ''' Trim, while these edge cases return numbers, so callers compare loosely. For "a,b,c" and
    ''' ",", TokeNUM 0 gives "3" and TokeNUM 2 gives "b".
    ''' </summary>
    Function getoke(ByRef data As String, ByRef toke As String, ByRef TokeNUM As Object) As Object
        On Error Resume Next
        Dim parts As String()
        If data = "" Then
            getoke = 0
            Exit Function
        End If
        If InStr(data, toke) = 0 Then
            If TokeNUM <> 0 Then
                getoke = data
                Exit Function
            Else
                getoke = 1
            End If
            Exit Function
        End If
        Select Case TokeNUM
            Case 0
GoTo countFields
            Case Else
GoTo readField
        End Select
countFields:
        parts = Split(data, toke)
        getoke = Trim(UBound(parts) + 1)
        Exit Function
readField:
        ' The Split limit of TokeNUM+2 stops splitting past the wanted field and leaves the tail
        ' in the last element. vbTextCompare lets letter delimiters match in either case.
        parts = Split(data, toke, TokeNUM + 2, vbTextCompare)
        ' An index past the last field raises, and Resume Next hands that to the Err test. The
        ' function then answers with the field count, so getoke("a,b,c", ",", 5) returns "3".
        getoke = parts(TokeNUM - 1)
        If Err.Number <> 0 Then
GoTo countFields
        End If
        Err.Clear()
    End Function

    ''' <summary>
    ''' Works like getoke, but keeps the split array in a Static variable shared by all calls. Only
    ''' a call with new1 True re-splits data for a field read; calls with new1 False read the array
    ''' left by the last split, whatever data they are given, and a count call also replaces it. For
    ''' each new string, call first with new1 True and with the largest TokeNUM later calls will
    ''' read, because the limit TokeNUM+2 leaves later fields joined in the last element.
    ''' </summary>
    Function getoke2(ByRef data As String, ByRef toke As String, ByRef TokeNUM As Object, Optional ByRef new1 As Boolean = False) As Object
        On Error Resume Next
        Static parts As String()
        If data = "" Then
            getoke2 = 0
            Exit Function
        End If
        If InStr(data, toke) = 0 Then
            If TokeNUM <> 0 Then
                getoke2 = data
                Exit Function
            Else
                getoke2 = 1
            End If

            Exit Function
        End If

        Select Case TokeNUM
            Case 0
GoTo countFields
            Case Else
GoTo readField
        End Select
countFields:
        parts = Split(data, toke)
        getoke2 = Trim(UBound(parts) + 1)
        Exit Function
readField:
        If new1 = True Then
            parts = Split(data, toke, TokeNUM + 2, vbTextCompare)
        End If
        ' With no cached array or a too-large index this raises, and the function falls back to
        ' counting the fields of data, which also refills the cache.
        getoke2 = parts(TokeNUM - 1)
        If Err.Number <> 0 Then
            GoTo countFields
        End If
        Err.Clear()

    End Function

    ''' <summary>
    ''' Splits once and compares each field with MatchToke case-insensitively through UCase. It
    ''' returns the 1-based position as a string, or "0" when nothing matches, so Findtoke("A,b,C",
    ''' ",", "c") returns "3".
    ''' </summary>
    Function Findtoke(ByRef data As String, ByRef toke As String, ByRef MatchToke As String) As Object
        Dim index As Integer
        Dim all As String()
        all = Split(data, toke)
        For index = 0 To UBound(all)
            If UCase(all(index)) = UCase(MatchToke) Then
                Return CStr(index + 1)
            End If
        Next
        Return "0"
    End Function

    ''' <summary>
    ''' Exact-match variant that walks the fields through getoke, re-splitting data on each call,
    ''' and returns the position as a number or 0. For empty data getoke's count is 0, so the loop
    ''' does not run.
    ''' </summary>
    Function Findtoke2(ByRef data As String, ByRef toke As String, ByRef MatchToke As String)
        Dim index As Short
        For index = 1 To getoke(data, toke, 0)
            If getoke(data, toke, index) = MatchToke Then
                Return index
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Builds a digit string from three characters of a random number, the rounded digits of a
    ''' second draw, and DateString and TimeString with their separators removed. The first draw is
    ''' repeated when its three characters are not numeric, for example when its text uses exponent
    ''' notation.
    ''' </summary>
    Function uniquenumber() As String
filter1:
        Dim q As String
        q = Mid(Replace(Rnd(23), ".", ""), 2, 3)
        If Not IsNumeric(q) Then GoTo filter1
        Dim n As String
        n = q & Replace(Math.Round(Rnd(10), 2), ".", "") & Replace(DateString(), "-", "") & Replace(TimeString(), ":", "")
        Return n
    End Function

    ''' <summary>
    ''' Moves field TokeNUM to position newtokenum. It reads the field, deletes it through deltoke,
    ''' then rebuilds the list, inserting the moved field when x reaches newtokenum and copying the
    ''' remaining fields in order. For "a,b,c,d" moving 1 to 3, data becomes "b,c,d" and the loop
    ''' yields "b,c,a,d". Because data is ByRef, the caller's string is left without the moved
    ''' field. When the guard is false the result is Nothing.
    ''' </summary>
    Function MoveToke(ByRef data As String, ByRef toke As String, ByRef TokeNUM As Short, ByRef newtokenum As Short)
        Dim x As Short
        MoveToke = Nothing
        Dim moved As String = ""


        If TokeNUM And newtokenum <> 0 Then
            Dim tokecount As Integer = getoke(data, toke, 0)
            Dim mytoke As String = getoke(data, toke, TokeNUM)
            data = deltoke(data, toke, TokeNUM)
            For x = 1 To tokecount
                If x = newtokenum Then
                    If moved = "" Then
                        moved = mytoke
                    Else
                        moved = moved & toke & mytoke
                    End If
                End If
                ' The reduced data has tokecount-1 fields, so the last pass copies nothing and
                ' only places the moved field when newtokenum equals tokecount.
                If x <> tokecount Then
                    If moved = "" Then
                        moved = getoke(data, toke, x)
                    Else
                        moved = moved & toke & getoke(data, toke, x)
                    End If
                End If
            Next
            MoveToke = moved
        End If
    End Function
    ''' <summary>
    ''' Rebuilds data field by field, comparing one character at a time with toke, so only a
    ''' one-character delimiter is recognised. Each delimiter closes a field, which is copied, or
    ''' replaced by NewToke when it is field TokeNumber. Numbers past the last field leave the text
    ''' as it was. reptoke("a,b,c", ",", 2, "X") returns "a,X,c", and empty data skips the loop and
    ''' returns Nothing.
    ''' </summary>
    Function reptoke(ByRef data As String, ByRef toke As String, ByRef TokeNumber As Short, ByRef NewToke As String)
        Dim nwdata As String = Nothing, i As Object, strt As Integer = 1
        Dim count As Object = 0
        For i = 1 To Len(data)
            If Mid(data, i, 1) <> toke Then GoTo nxt
top:
            count = count + 1
            If count = TokeNumber Then
                ' Testing IsNothing rather than emptiness marks the first field, so an empty first
                ' field still gets a separator before the next one.
                If IsNothing(nwdata) Then
                    nwdata = NewToke
                Else
                    nwdata = nwdata & toke & NewToke
                End If
            Else
                If IsNothing(nwdata) Then
                    nwdata = Mid(data, strt, i - strt)
                Else
                    nwdata = nwdata & toke & Mid(data, strt, i - strt)
                End If
            End If
            strt = i + 1
nxt:
            ' At the last character the index is doubled and control jumps back to close the final
            ' field. Mid from strt with the oversized length takes the rest of the text, and the
            ' doubled index then ends the For loop. If the text ends with toke, this pass adds an
            ' empty last field.
            If i = Len(data) Then
                i = i + i
                GoTo top
            End If

        Next


        Return nwdata
    End Function

    ''' <summary>
    ''' Removes 1-based field TokeNumber by splitting, copying every other field into kept and
    ''' joining them with toke, so deltoke("a,b,c", ",", 2) gives "a,c". TokeNumber 0, or a number
    ''' past the last field, returns data unchanged. Deleting the only field returns "".
    ''' </summary>
    Function deltoke(ByRef data As String, ByRef toke As String, ByRef TokeNumber As Short)
        Dim fieldIndex, i As Integer
        Select Case TokeNumber
            Case 0
                Return (data)
            Case Else
                Dim dstr As String() = Split(data, toke, , vbTextCompare)
                Dim lastIndex As Integer = UBound(dstr)
                Select Case lastIndex
                    Case TokeNumber - 1
                        Select Case TokeNumber - 1
                            Case 0
                                Return ("")
                        End Select
                end select
                if TokeNumber - 1 > lastIndex then
                    Return (data)
                end if
                ' kept has one slot fewer than dstr. i counts only the copied fields, so the slots
                ' fill in order.
                Dim kept(lastIndex - 1) As String
                For fieldIndex = 0 To lastIndex
                    If fieldIndex <> TokeNumber - 1 Then
                        kept(i) = dstr(fieldIndex)
                        i = i + 1
                    End If
                Next
                Return Join(kept, toke)


        End Select

    End Function

    ''' <summary>
    ''' Returns False for every key code except Enter, Backspace and the digits 48 to 57.
    ''' </summary>
    Public Function ValidateNumInput(ByRef KeyAscii As Short)
        Select Case KeyAscii
            Case Is = 13      ' Carriage return
                ValidateNumInput = True
            Case Is = 8       ' Backspace
                ValidateNumInput = True
            Case 48 To 57     ' 0 to 9
                ValidateNumInput = True
            Case Else
                ValidateNumInput = False
                Return False
        End Select
    End Function
    ''' <summary>
    ''' The text must be numeric. When it has a dot after the first character and not at the end, at
    ''' most two digits may follow that dot. "12.3" passes and "12.345" fails, while ".5" and "12."
    ''' skip the decimal check.
    ''' </summary>
    Function ValidNumber(ByRef num As String)
        If IsNumeric(num) = False Then Return False
        If InStr(num, ".") > 1 And InStr(num, ".") <> Len(num) Then
            If Len(Mid(num, InStr(num, ".") + 1, Len(num))) <= 2 Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Empty strings count as 0, and because the arguments are ByRef, the caller's variable is set
    ''' to "0" as well. CDec keeps the product in Decimal, so 0.1 times 3 is exactly 0.3.
    ''' </summary>
    Function Mcalc(ByRef num1 As String, ByRef num2 As String)
        If num1 = "" Then num1 = 0
        If num2 = "" Then num2 = 0
        Return CDec(num1) * CDec(num2)
    End Function
    ''' <summary>
    ''' Returns num1 minus num2, with the same empty-to-zero rule as Mcalc.
    ''' </summary>
    Function SCalc(ByRef num1 As String, ByRef num2 As String)
        If num1 = "" Then num1 = 0
        If num2 = "" Then num2 = 0
        Return CDec(num1) - CDec(num2)
    End Function
    ''' <summary>
    ''' Returns the Decimal sum with the same rule; Agraph and Cmbook call it with string fields.
    ''' </summary>
    Function ACalc(ByRef num1 As String, ByRef num2 As String)
        If num1 = "" Then num1 = 0
        If num2 = "" Then num2 = 0
        Return CDec(num1) + CDec(num2)
    End Function
    ''' <summary>
    ''' Keypress filter that returns KeyAscii to accept the key and 12 to reject it. Backspace
    ''' always passes. Otherwise the digit the key stands for, KeyAscii - 48, is appended to num and
    ''' the whole text must pass ValidNumber. With num "3.45", the key "6" gives "3.456" and is
    ''' rejected.
    ''' </summary>
    Function checkNumber(ByRef num As String, ByRef KeyAscii As Short)
        If KeyAscii = 8 Then Return KeyAscii 'pressed backspace
        If ValidateNumInput(KeyAscii) = False Then Return 12
        If ValidateNumInput(KeyAscii) = True Then
            If ValidNumber(num & KeyAscii - 48) = False Then
                Return 12
            Else
                Return KeyAscii
            End If
        Else
            Return KeyAscii
        End If

    End Function
    ''' <summary>
    ''' Uses the same accept and reject codes as checkNumber, judged on the text already typed.
    ''' Before a dot exists, digits, Enter, Backspace and "." (46) pass. Once num has a dot, a
    ''' second dot is refused, and digits pass only while fewer than two characters follow the dot:
    ''' "4.5" accepts another digit but "4.59" does not.
    ''' </summary>
    Function CheckPrice(ByRef num As String, ByRef KeyAscii As Short)
        If KeyAscii = 8 Then Return KeyAscii 'pressed backspace
        If InStr(num, ".") = 0 Then
            If ValidateNumInput(KeyAscii) = True Or KeyAscii = 46 Then
                Return KeyAscii
            Else
                Return 12
            End If
        Else
            If KeyAscii = 46 Then Return 12
            If Len(Mid(num, InStr(num, ".") + 1, Len(num))) < 2 And ValidateNumInput(KeyAscii) = True Then
                Return KeyAscii
            Else
                Return 12
            End If
        End If

    End Function

    ''' <summary>
    ''' Maps 1 to 12 to English month names, and 0 or anything above 12 to "Unknowned". Negative
    ''' numbers match no branch and reach the end without a return value.
    ''' </summary>
    Function NMonth(ByRef number As Short)
        If number = 1 Then Return "January"
        If number = 2 Then Return "February"
        If number = 3 Then Return "March"
        If number = 4 Then Return "April"
        If number = 5 Then Return "May"
        If number = 6 Then Return "June"
        If number = 7 Then Return "July"
        If number = 8 Then Return "August"
        If number = 9 Then Return "September"
        If number = 10 Then Return "October"
        If number = 11 Then Return "November"
        If number = 12 Then Return "December"
        If number = 0 Or number > 12 Then Return "Unknowned"

    End Function
    ''' <summary>
    ''' Pads TextStr on the right with fillvar until it is lengh characters long, and since TextStr
    ''' is ByRef the caller's string is padded too: "ab" padded with "." to 5 gives "ab...". Longer
    ''' text is cut after lengh-3 characters and followed by three fill characters, Chr(5), and the
    ''' text again from position lengh-3. Chr(5) is written as that marker, so it is refused as a
    ''' fill character.
    ''' </summary>
    Function FillWith(ByRef TextStr As String, ByRef fillvar As String, ByRef lengh As Short) As String
        If fillvar = Chr(5) Then
            MsgBox("invalid usage of fillwith")
            Exit Function
        End If
        If Len(TextStr) > lengh Then

            Return Mid(TextStr, 1, lengh - 3) & fillvar & fillvar & fillvar & Chr(5) & Mid(TextStr, lengh - 3, Len(TextStr))
        End If
        Dim i As Short
        Dim fillLenght As Short = lengh - Len(TextStr)
        For i = 1 To fillLenght
            TextStr = TextStr & fillvar
        Next
        Return TextStr

    End Function
    ''' <summary>
    ''' Switches between two forms. An all-numeric value is shown as "(123) 456 - 7890" from
    ''' characters 1-3, 4-6 and 7-10. Anything else has parentheses, dashes, spaces and underscores
    ''' stripped, so the formatted form comes back as "1234567890".
    ''' </summary>
    Function FormatPhone(ByRef PhoneNumber As String)
        If IsNumeric(PhoneNumber) Then
            Return "(" & Mid(PhoneNumber, 1, 3) & ") " & Mid(PhoneNumber, 4, 3) & " - " & Mid(PhoneNumber, 7, 4)
        Else
            Return Replace(Replace(Replace(Replace(Replace(PhoneNumber, "(", ""), ")", ""), "-", ""), " ", ""), "_", "")
        End If

    End Function
    ''' <summary>
    ''' Puts a space after every character, so "123" becomes "1 2 3 " with a trailing space.
    ''' </summary>
    Function FormatPhone2(ByRef PhoneNumber As String)
        Dim x, y As Short
        Dim spaced As String
        y = Len(PhoneNumber)
        For x = 1 To y
            spaced = spaced & Mid(PhoneNumber, x, 1) & " "
        Next
        Return spaced

    End Function
    ''' <summary>
    ''' Walks from the last index down, so removing an item does not shift the indexes still to be
    ''' visited.
    ''' </summary>
    Function RemoveMulti(ByRef listbox)
        Dim i As Short = listbox.ListCount - 1
        While i >= 0
            If listbox.Selected(i) = True Then listbox.RemoveItem(i)
            i = i - 1
        End While
    End Function
    ''' <summary>
    ''' IGraph holds three tab-separated sections of vertical-tab-separated numbers. A section that
    ''' is "0", empty or shorter than 49 characters is first replaced with the zero section, and
    ''' because IGraph is ByRef the caller's copy is reset too. Every section then gets xTimes added
    ''' to the field for the current hour (1 to 24) and the currency value of Sprice added to field
    ''' 25. The result is the three updated sections joined by tabs; the increments are not written
    ''' back into IGraph.
    ''' </summary>
    Function Agraph(ByRef IGraph As String, ByRef Sprice As String, ByRef xTimes As Short)
        Dim i As Short
        If getoke(IGraph, vbTab, 1) = "0" OrElse getoke(IGraph, vbTab, 1) = "" OrElse Len(getoke(IGraph, vbTab, 1)) < 49 Then
            Dim zeros As String = 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0
            IGraph = zeros & vbTab & getoke(IGraph, vbTab, 2) & vbTab & getoke(IGraph, vbTab, 3)
        End If
        If getoke(IGraph, vbTab, 2) = "0" OrElse getoke(IGraph, vbTab, 2) = "" OrElse Len(getoke(IGraph, vbTab, 2)) < 49 Then
            Dim zeros As String = 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0
            IGraph = getoke(IGraph, vbTab, 1) & vbTab & zeros & vbTab & getoke(IGraph, vbTab, 3)
        End If
        If getoke(IGraph, vbTab, 3) = "0" OrElse getoke(IGraph, vbTab, 3) = "" OrElse Len(getoke(IGraph, vbTab, 3)) < 49 Then
            Dim zeros As String = 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0 & vbVerticalTab & 0
            IGraph = getoke(IGraph, vbTab, 1) & vbTab & getoke(IGraph, vbTab, 2) & vbTab & zeros
        End If


        ' The hour after midnight, hour 0, is counted in field 24.
        Dim hourField As Short = Hour(TimeOfDay())
        If hourField = 0 Then hourField = 24
        For i = 1 To 3
            Dim newstring As String
            ' Each pass raises the hour field of section i by xTimes and puts the section back
            ' into a copy of IGraph. It then raises field 25 of that section by Sprice and keeps
            ' only the section. In the hour from 2 PM, with xTimes 1 and Sprice 5, field 14 goes
            ' from 0 to 1 and field 25 from 0 to 5.
            newstring = reptoke(getoke(IGraph, vbTab, i), vbVerticalTab, hourField, getoke(getoke(IGraph, vbTab, i), vbVerticalTab, hourField) + xTimes)
            newstring = reptoke(IGraph, vbTab, i, newstring)
            newstring = reptoke(getoke(newstring, vbTab, i), vbVerticalTab, 25, ACalc(getoke(getoke(newstring, vbTab, i), vbVerticalTab, 25), FormatCurrency(Sprice)))
            If Agraph = "" Then
                Agraph = newstring
            Else
                Agraph = Agraph & vbTab & newstring
            End If

        Next


    End Function

    ''' <summary>
    ''' Clears the list and adds a "Product class" header row. It then adds one row per
    ''' Chr(6)-separated value of recset.Fields(2). A value with no Chr(6) still adds one row, and
    ''' an empty value adds none.
    ''' </summary>
    Function retriveClass(ByRef listbox, ByRef recset)


        With listbox
            .clear()
            .Rows = 0
            .AddItem("Product class")
            For index As Short = 1 To getoke(recset.Fields(2), Chr(6), 0)
                .AddItem(getoke(recset.Fields(2), Chr(6), index))
            Next
        End With

    End Function


    ''' <summary>
    ''' Confstr19 is a vertical-tab list of records whose fields are split by Chr(6). The result is
    ''' True when the first field of any record equals Name.
    ''' </summary>
    Function checkDname(ByRef Name As String, ByRef Confstr19 As String)
        For i As Short = 1 To getoke(Confstr19, vbVerticalTab, 0)
            If getoke(getoke(Confstr19, vbVerticalTab, i), Chr(6), 1) = Name Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads a Chr(6)-separated record. Field 2 "R" with field 4 "MySQL" gives an ODBC string built
    ''' from fields 7 (server), 8 (port), 3 (database), 5 (user, default sa) and 6 (password). Any
    ''' other field 2 with field 4 "MsAccess" gives a Jet OLE DB string with field 3 as the data
    ''' source, the password in double quotes and user admin by default. Other combinations leave
    ''' ConStr unassigned.
    ''' </summary>
    Function BuildConString(ByRef dbConStringHldr As String)
        Dim ConStr As String
        If getoke(dbConStringHldr, Chr(6), 2) = "R" Then

            If getoke(dbConStringHldr, Chr(6), 4) = "MySQL" Then

                ConStr = "Driver={MySQL ODBC 3.51 Driver};Server=" & getoke(dbConStringHldr, Chr(6), 7) & ";Port=" & getoke(dbConStringHldr, Chr(6), 8)

                ConStr = ConStr & ";DATABASE=" & getoke(dbConStringHldr, Chr(6), 3)

                If getoke(dbConStringHldr, Chr(6), 5) <> "" Then
                    ConStr = ConStr & ";UID=" & getoke(dbConStringHldr, Chr(6), 5)

                Else
                    ConStr = ConStr & ";UID=sa"

                End If

                If getoke(dbConStringHldr, Chr(6), 6) <> "" Then
                    ConStr = ConStr & ";PWD=" & getoke(dbConStringHldr, Chr(6), 6)

                Else
                    ConStr = ConStr & ";PWD="

                End If



            End If
        Else

            If getoke(dbConStringHldr, Chr(6), 4) = "MsAccess" Then
                ConStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & getoke(dbConStringHldr, Chr(6), 3)
                If getoke(dbConStringHldr, Chr(6), 6) <> "" Then
                    ConStr = ConStr & ";Password=" & Chr(34) & getoke(dbConStringHldr, Chr(6), 6) & Chr(34)
                Else
                    ConStr = ConStr & ";Password="
                End If
                If getoke(dbConStringHldr, Chr(6), 5) <> "" Then
                    ConStr = ConStr & ";User ID=" & getoke(dbConStringHldr, Chr(6), 5)
                Else
                    ConStr = ConStr & ";User ID=admin"
                End If

                ConStr = ConStr & ";Mode=Read|Write|Share Deny None;"

            End If

        End If
        Return ConStr
    End Function

    ''' <summary>
    ''' Draws a random number with its dot removed, redrawing when its text has an exponent "E",
    ''' until the value matches no record in Confval. Records whose field 2 is "L" are compared on
    ''' field 9 and all others on field 11. Continue For skips the field 11 test for "L" records,
    ''' and any match restarts with a new draw. An empty Confval accepts the first draw.
    ''' </summary>
    Function CheckSIDSetup(ByRef Confval As String)
drawSid:
        Dim sid As String
        Dim x As Short
        sid = Replace(Rnd(1), ".", "")
        If InStr(sid, "E") Then GoTo drawSid
        For x = 1 To getoke(Confval, vbVerticalTab, 0)
            If getoke(getoke(Confval, vbVerticalTab, x), Chr(6), 2) = "L" Then
                If getoke(getoke(Confval, vbVerticalTab, x), Chr(6), 9) <> sid Then Continue For
                GoTo drawSid
            End If
            If getoke(getoke(Confval, vbVerticalTab, x), Chr(6), 11) = sid Then GoTo drawSid
        Next
        Return sid
    End Function
    ''' <summary>
    ''' Any nonzero remainder counts as odd, so negative odd numbers, whose Mod 2 is -1, are odd
    ''' too.
    ''' </summary>
    Function IsOdd(ByVal lngNumber As Integer) As Boolean
        IsOdd = IIf((lngNumber Mod 2 = 0), False, True)
    End Function

    ''' <summary>
    ''' Keypress filter for a dotted IPv4 address in tbox that returns True to accept the key.
    ''' Backspace passes. A dot passes only while the text has fewer than four parts and does not
    ''' already end with a dot. A digit is appended to the text, and the last part of the result is
    ''' range-checked: "25" plus "5" gives "255" and is refused, while "192.168.1" plus "5" gives
    ''' part "15" and passes. Keys other than digits, Enter and Backspace fail ValidateNumInput.
    ''' </summary>
    Function ValidIP(ByRef tbox As Object, ByRef KeyAscii As Short)

        Dim partCount, blockCount As Object, lastPart As String
        If KeyAscii = 8 Then 'pressed backspace
            ValidIP = True
            Exit Function
        End If


        If KeyAscii = 46 Then
            blockCount = getoke(tbox.Text, ".", 0)
            If blockCount >= 4 Then
                ValidIP = False
                Exit Function

            Else
                If Right(tbox.Text, 1) <> "." Then
                    ValidIP = True
                Else
                    ValidIP = False
                End If
            End If

            Exit Function
        End If


        If ValidateNumInput(KeyAscii) = False Then Return False
        lastPart = tbox.Text & (KeyAscii - 48)
        ' The field count of the extended text is the index of its last part, so this keeps only
        ' the part being typed.
        lastPart = getoke(lastPart, ".", getoke(lastPart, ".", 0))
        partCount = getoke(tbox.Text, ".", 0)
        ' lastPart must be 1 to 254 when it is the first part or four parts exist, and 0 to 254
        ' otherwise.
        If partCount = 4 Then
            If lastPart < 255 And lastPart > 0 Then
                ValidIP = True
            Else
                ValidIP = False
            End If
        Else
            If InStr(tbox.Text, ".") Then
                If lastPart < 255 Then
                    ValidIP = True
                Else
                    ValidIP = False
                End If
            Else
                If lastPart < 255 And lastPart > 0 Then
                    ValidIP = True
                Else
                    ValidIP = False
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Turns Timevar into SQL date text for the normalised DbType. DbType is ByRef, so the caller's
    ''' value becomes upper case and provider names are replaced by MYSQL or MSACCSESS. Text that
    ''' DateValue cannot parse returns "". timetype 0 gives year-month-day without zero padding for
    ''' MySQL and Today for Access, and timetype 1 adds the time. Other timetype or type values
    ''' leave the result unassigned.
    ''' </summary>
    Function Cmbook(ByRef Timevar As String, ByRef timetype As Short, ByRef DbType As String)
        Dim btime As String
        On Error Resume Next
        Err.Clear()
        DbType = UCase(DbType)
        If InStr(DbType, "MSDASQL") > 0 Then
            DbType = "MYSQL"
        End If
        If InStr(DbType, "MICROSOFT.JET") > 0 Then

            DbType = "MSACCSESS"

        End If
        Dim sqlDate As String
        btime = DateValue(Timevar)
        If Err.Number <> 0 Then
            Return ""

        End If
        If timetype = 0 Then
            If DbType = "MYSQL" Then

                sqlDate = Year(btime) & "-" & Month(btime) & "-" & DateAndTime.Day(Timevar)
                Return sqlDate

            End If
            If DbType = "MSACCSESS" Then
                Return Today
            End If
        End If
        If timetype = 1 Then
            If DbType = "MYSQL" Then
                sqlDate = Year(btime) & "-" & Month(btime) & "-" & DateAndTime.Day(btime)
                ' The hour is read from TimeValue's text, so this relies on an h:mm:ss AM/PM form.
                ' PM adds 12, so 3:05:00 PM gives 15:05:00, and the 24 that 12 PM produces is set
                ' back to 12; 12 AM becomes 00.
                If getoke(TimeValue(Timevar), " ", 2) = "PM" Then
                    btime = ACalc(getoke(TimeValue(Timevar), ":", 1), 12) & ":" & getoke(TimeValue(Timevar), ":", 2) & ":" & getoke(TimeValue(Timevar), ":", 3)
                    If getoke(btime, ":", 1) = "24" Then btime = reptoke(btime, ":", 1, "12")
                    Cmbook = sqlDate & " " & Replace(Replace(btime, "AM", ""), "PM", "")
                Else
                    Cmbook = sqlDate & " " & Replace(Replace(TimeValue(Timevar), "AM", ""), "PM", "")
                    If getoke(TimeValue(Timevar), " ", 2) = "AM" And getoke(TimeValue(Timevar), ":", 1) = "12" Then
                        Cmbook = reptoke(CStr(Cmbook), " ", 2, reptoke(getoke(CStr(Cmbook), " ", 2), ":", 1, "00"))
                    End If
                End If

            ElseIf DbType = "MSACCSESS" Then
                ' Access always gets today's date with Timevar's time of day, with the AM/PM text
                ' removed.
                sqlDate = Today() & " " & Replace(Replace(TimeValue(Timevar), "AM", ""), "PM", "")

                Return sqlDate
            End If
        End If
    End Function
    ''' <summary>
    ''' Cuts the value's text to two decimals instead of rounding: 3.14159 gives 3.14 and -2.678
    ''' gives -2.67. Values whose text has no dot come back unchanged.
    ''' </summary>
    Function RoundN(ByRef Dnumber As Double)
        If InStr(CStr(Dnumber), ".") = 0 Then Return Dnumber
        Return CDbl(getoke(Dnumber, ".", 1) & "." & Mid(getoke(Dnumber, ".", 2), 1, 2))
    End Function
    ''' <summary>
    ''' Trims, then repeats the replace until no double space remains, because one pass over five
    ''' spaces still leaves three. s is ByRef and is rewritten.
    ''' </summary>
    Function FormatSpaces(ByRef s As String) As String
        s = Trim(s)
        While (InStr(s, New String(" "c, 2)) > 0)
            s = Replace(s, New String(" "c, 2), " ")
        End While
        Return s
    End Function
    ''' <summary>
    ''' With Resume Next any object can be passed: a failing Clear does not stop Rows = 0, and
    ''' objects without these members raise nothing.
    ''' </summary>
    Function Safeclear0(ByRef vdata)
        On Error Resume Next
        vdata.Clear()
        vdata.Rows = 0
    End Function
    Function Safeclear(ByRef vdata)
        On Error Resume Next
        vdata.Clear()

    End Function
    ''' <summary>
    ''' Hex of a negative Integer is its 32-bit two's complement, so -1 gives "FFFFFFFF".
    ''' </summary>
    Function Long2Hex(ByRef Lval As Integer) As String
        Long2Hex = Hex(Lval)
    End Function
    ''' <summary>
    ''' Keeps each character that IsNumeric accepts on its own, plus "-" and ".", and returns "0"
    ''' when nothing is kept. "(555) 12-3.4" gives "55512-3.4".
    ''' </summary>
    Function Cnumeric(ByRef data As String) As String
        Dim i As Integer
        For i = 1 To Len(data)
            If IsNumeric(Mid(data, i, 1)) Then
                Cnumeric = formatHolder(Cnumeric, Mid(data, i, 1), "")
            Else
                If InStr("+-.", Mid(data, i, 1)) > 1 Then
                    Cnumeric = formatHolder(Cnumeric, Mid(data, i, 1), "")
                End If
            End If
        Next
        If Len(Cnumeric) = 0 Then Cnumeric = 0
    End Function
    ''' <summary>
    ''' Checks only that the text starts with "{" and ends with "}", not what lies between them, so
    ''' "{x}" passes.
    ''' </summary>
    Function IsGUID(ByRef data As String) As Boolean
        If InStr(data, "}") Then
            If Mid(data, 1, 1) = "{" And Mid(data, InStr(data, "}"), 1) = "}" Then
                If Mid(data, Len(data), 1) = "}" Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes each character code plus seed as decimal text and pads two-digit results to three
    ''' digits. With seed 10, "A" (65) becomes "075" and "d" (100) becomes "110". unSalt can reverse
    ''' the result only when every code has exactly three digits.
    ''' </summary>
    Function Saltshake(ByRef data As String, ByVal seed As Integer) As String
        'seed must be at least -+5
        Dim i As Integer = 0
        Dim sData As String = ""
        Dim part As String = ""
        For i = 1 To Len(data)
            part = (Asc(Mid(data, i, 1))) + seed
            If part.Length = 2 Then
                part = "0" & part
            End If
            sData += part
        Next
        Saltshake = sData
    End Function
    ''' <summary>
    ''' Reads the text in three-digit groups: Step 2 plus the extra increment moves i forward by 3.
    ''' Each group minus seed is turned back into a character, so "075" with seed 10 gives "A".
    ''' </summary>
    Function unSalt(ByRef data As String, ByVal seed As Integer) As String
        'seed must be at least -+5
        Dim i As Integer = 0
        Dim sData As String = ""
        For i = 1 To Len(data) Step 2
            sData += Chr((CDbl(Mid(data, i, 3))) - seed)
            i = i + 1
        Next
        unSalt = sData
    End Function

    Public Enum Bitversion
        x32
        x64
    End Enum
    ''' <summary>
    ''' Bits and intialized cache the first result of checkBitInstalled; intialized stays 0 until
    ''' that first scan completes.
    ''' </summary>
    Private Bits As Bitversion
    Private intialized As Integer
    ''' <summary>
    ''' The first call walks the environment by index until it reaches an empty entry, takes the
    ''' ProgramFiles value and checks for a Program Files (x86) folder on that drive. Later calls
    ''' return the cached Bits without scanning again.
    ''' </summary>
    Public Function checkBitInstalled() As Bitversion
        If intialized > 0 Then
            Return Bits
        End If
        On Error Resume Next
        Dim i As Integer = 0
        Dim programFiles As String = ""
        While Environ(i) <> ""
            If getoke(Environ(i), "=", 1) = "ProgramFiles" Then
                programFiles = getoke(Environ(i), "=", 2)
            End If
            i = i + 1
        End While
        ' If Program Files (x86) exists on the ProgramFiles drive the result is x64, otherwise
        ' x32.
        If Len(Dir(getoke(programFiles, ":", 1) & ":\Program Files (x86)", vbDirectory)) > 0 Then
            checkBitInstalled = Bitversion.x64
            Bits = Bitversion.x64
        Else
            checkBitInstalled = Bitversion.x32
            Bits = Bitversion.x32
        End If
        intialized = 1
        Err.Clear()

    End Function


End Module
