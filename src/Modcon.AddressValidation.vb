' Checks IPv4 and IPv6 address text and rewrites accepted IPv6 addresses into a fixed-width form,
' with every group padded to four hex digits. validate_ipv6addresses splits an 'address/prefix'
' value and routes it: a prefix followed by a space and another word goes to validateipv6address
' (the EUI-64 form), and a bare prefix goes to validateipv6address1. The result lands in the
' module-level stripvaddr. Both IPv6 validators store the parsed prefix in prflen and their built
' address in strentaddr, so those module values reflect the latest call. validateipv6address1
' tests groups with checkforipv6_hexenry and pads the halves around '::' with insertzeros, while
' validateipv6address checks and pads its groups inline. validateipaddandmask handles dotted IPv4
' text using the digit-and-dot character check, and two more per-character checks accept digits
' only, or letters and digits.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Partial Module Modcon
    ''' <summary>
    ''' Returns True when the text has at least one colon, starts with a character from 2-9 or a-e
    ''' (either case), and every colon-separated group has 1 to 4 hex digits. Text without a colon
    ''' returns False because the function value is never set on that path. Example: '2001:db8'
    ''' passes, '1:2' fails on its first character, and 'f000:1' fails because f lies outside a-e.
    ''' </summary>
    Private Function checkforipv6_hexenry(ByVal stripv) As Boolean

        Dim strval As String
        Dim lenofstr As Integer
        Dim getaddresses() As String
        Dim stroneaddr As String

        ' Splitting on ':' turns a '::' into an empty group, which then fails the 1-to-4 length
        ' test below.
        getaddresses = Split(stripv, ":")
        If UBound(getaddresses) > 0 Then
            strval = Left(getaddresses(0), 1)
            checkforipv6_hexenry = strval Like "[2-9 a-e A-E]"
            If checkforipv6_hexenry = True Then

                For x = 0 To UBound(getaddresses)

                    stroneaddr = getaddresses(x)
                    lenofstr = Len(stroneaddr)
                    ' Each group must be 1 to 4 characters long. The inner loop checks one
                    ' character per pass by reading the leftmost character and then dropping it
                    ' with Right.
                    If lenofstr > 0 And lenofstr <= 4 Then

                        For y = 1 To lenofstr
                            strval = Left(stroneaddr, 1)
                            checkforipv6_hexenry = strval Like "[0-9 a-f A-F]"
                            If checkforipv6_hexenry = False Then
                                Exit For
                            Else
                                stroneaddr = Right(stroneaddr, Len(stroneaddr) - 1)
                            End If
                        Next y
                    Else
                        checkforipv6_hexenry = False
                        Exit For
                    End If
                    ' Carries a failed character out of the group loop; otherwise the next group's
                    ' checks would overwrite the result with True.
                    If checkforipv6_hexenry = False Then
                        Exit For
                    End If
                Next x
            Else
                checkforipv6_hexenry = False
            End If

        End If
        If checkforipv6_hexenry = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Expects 'address/prefix' or 'address/prefix word'. Without a '/' nothing is assigned, and
    ''' stripvaddr keeps whatever value it held before.
    ''' </summary>
    Private Sub validate_ipv6addresses(ByVal cmndvalue As String)

        Dim str3 As String()
        Dim str2() As String

        str2 = Split(cmndvalue, "/")

        If UBound(str2) > 0 Then 'Ensure that prefix length is present
            ' Only the text after the first '/' is examined. For '2001:db8::/64 eui-64' this gives
            ' '64' and 'eui-64', and the EUI-64 validator receives the whole '64 eui-64'.
            str3 = Split(str2(1), " ")
            If UBound(str3) > 0 Then  'check if eui-64 has been specified in the prefix len, 
                'if yes then verify the ipv6 address 
                'Else Check for possible ipv6 compression address validation Only
                stripvaddr = validateipv6address(str2(0), str2(1))
            Else
                stripvaddr = validateipv6address1(str2(0), str2(1))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Validates an IPv6 address with a plain prefix length and returns it expanded to eight groups
    ''' of four hex digits, or an empty string when rejected. The prefix must be numeric with 64
    ''' &lt;= prefix &lt; 128; otherwise the result is empty.
    ''' </summary>
    Private Function validateipv6address1(ByVal strv As String, ByVal strv1 As String) As String

        Dim coulnum As Integer
        Dim strsub As String
        Dim valaddressvalue As Boolean
        Dim tempaprnt As String
        Dim strlen As Integer
        Dim strone As String
        Dim strfirst As String
        Dim strpart As String
        Dim secstrsub() As String
        Dim splitaddr As String
        Dim eqprntstr() As String
        Dim tempaprnt1 As String, eqprntstr1 As String
        Dim adframt As String
        Dim atstrpo As Integer, strlen1 As Integer

        strone = ""
        adframt = ""
        tempaprnt1 = ""
        strsub = strv

        ' Counts '::' occurrences in coulnum by cutting the string just after each match. With a
        ' single '::', atstrpo ends as its position in strv; with none it stays 0.
        Do While InStr(1, strsub, "::") <> 0
            atstrpo = InStr(1, strsub, "::", CompareMethod.Text)
            strsub = Mid(strsub, atstrpo + 2)
            coulnum = coulnum + 1
        Loop
        ' prflen is set from this prefix before any address check, so it changes even when the
        ' address is later rejected.
        If IsNumeric(strv1) = True Then
            prflen = strv1
            If prflen >= 64 And prflen < 128 Then
                ' The compressed path needs exactly one '::' starting after character 4 and more
                ' than 6 characters overall, e.g. '2001:db8::1' with '::' at position 9. Anything
                ' else, including text with no '::', falls through to the full eight-group check
                ' below.
                If atstrpo > 4 And Len(strv) > 6 And coulnum = 1 Then
                    secstrsub = Split(strv, "::")

                    ' A trailing '::' leaves an empty right half, so only the left half is
                    ' validated and padded.
                    If Not secstrsub(1) = "" Then
                        splitaddr = secstrsub(0) & ":" & secstrsub(1) 'combine both back before processing
                    Else
                        splitaddr = secstrsub(0)
                    End If

                    eqprntstr = Split(splitaddr, ":") 'check for 6 colons
                    ' Two to seven groups are accepted, which leaves room for at least one zero
                    ' group in place of the '::'.
                    If UBound(eqprntstr) > 0 And UBound(eqprntstr) <= 6 Then
                        valaddressvalue = checkforipv6_hexenry(splitaddr)
                        If valaddressvalue = True Then
                            ' Each half is padded separately so that the combined length shows how
                            ' many groups are present.
                            tempaprnt = insertzeros(secstrsub(0))
                            If Not secstrsub(1) = "" Then
                                tempaprnt1 = insertzeros(secstrsub(1))
                            End If
                            If Not tempaprnt1 = "" Then
                                eqprntstr1 = tempaprnt & ":" & tempaprnt1
                            Else
                                eqprntstr1 = tempaprnt
                            End If
                            ' Padded groups are 4 characters joined by colons, so n groups give
                            ' 5n-1 characters, and the length selects 8-n zero groups to insert.
                            ' Example: '2001:db8::1' pads to '2001:0db8:0001' (14 characters, 3
                            ' groups), so five zero groups are inserted, giving
                            ' '2001:0db8:0000:0000:0000:0000:0000:0001'.
                            If Len(eqprntstr1) = 9 Then
                                adframt = ":0000:0000:0000:0000:0000:0000:"
                            ElseIf Len(eqprntstr1) = 14 Then
                                adframt = ":0000:0000:0000:0000:0000:"
                            ElseIf Len(eqprntstr1) = 19 Then
                                adframt = ":0000:0000:0000:0000:"
                            ElseIf Len(eqprntstr1) = 24 Then
                                adframt = ":0000:0000:0000:"
                            ElseIf Len(eqprntstr1) = 34 Then
                                adframt = ":0000:"
                            ElseIf Len(eqprntstr1) = 29 Then
                                adframt = ":0000:0000:"
                            End If
                            If Not tempaprnt1 = "" Then
                                strone = tempaprnt & adframt & tempaprnt1
                            Else
                                ' With no right half, adframt ends in a colon, which is removed
                                ' here. For example, '2001:db8::' becomes '2001:0db8' followed by
                                ' six zero groups.
                                strone = tempaprnt & adframt
                                strone = Left(strone, Len(strone) - 1)
                            End If
                        Else
                            valaddressvalue = False
                            strone = ""
                        End If 'value of valid addr=T
                    Else
                        valaddressvalue = False
                    End If

                Else
                    'split and validate the rest 
                    eqprntstr = Split(strv, ":")
                    ' Full form: the address must have exactly eight groups, and the first group
                    ' must be exactly four characters starting with 2-9 or a-e. If the first-group
                    ' test fails, strone stays empty.
                    If UBound(eqprntstr) > 0 And UBound(eqprntstr) = 7 Then
                        strlen = Len(eqprntstr(0))
                        strfirst = Left(eqprntstr(0), 1)
                        valaddressvalue = strfirst Like "[2-9 a-e A-E]"
                        If valaddressvalue = True And strlen = 4 Then
                            For x = 0 To UBound(eqprntstr)
                                strpart = eqprntstr(x)
                                strlen1 = Len(strpart)
                                If strlen1 > 0 And strlen1 <= 4 Then
                                    For y = 1 To strlen1
                                        strfirst = Left(strpart, 1)
                                        valaddressvalue = strfirst Like "[a-f 0-9 A-F]"
                                        If valaddressvalue = False Then
                                            Exit For
                                        Else
                                            strpart = Right(strpart, Len(strpart) - 1)
                                        End If
                                    Next y
                                Else
                                    valaddressvalue = False
                                    strone = ""
                                    Exit For
                                End If
                                ' Each accepted group is left-padded with zeros to four characters
                                ' and appended with a colon, and the final colon is stripped after
                                ' the loop. For example, '2001:db8:0:0:0:0:0:1' becomes
                                ' '2001:0db8:0000:0000:0000:0000:0000:0001'.
                                If valaddressvalue = True Then
                                    strpart = eqprntstr(x)
                                    If Len(strpart) > 0 And Len(strpart) = 3 Then
                                        strpart = "0" & strpart
                                        strone = strone & strpart & ":"
                                    ElseIf Len(strpart) > 0 And Len(strpart) = 2 Then
                                        strpart = "00" & strpart
                                        strone = strone & strpart & ":"
                                    ElseIf Len(strpart) > 0 And Len(strpart) = 1 Then
                                        strpart = "000" & strpart
                                        strone = strone & strpart & ":"
                                    ElseIf Len(strpart) > 0 And Len(strpart) = 4 Then
                                        strone = strone & strpart & ":"
                                    End If
                                Else
                                    ' Clearing strone on any bad group makes the whole result
                                    ' empty rather than a partial address.
                                    strone = ""
                                    Exit For
                                End If
                            Next x
                            If Not strone = "" Then
                                strone = Left(strone, Len(strone) - 1)
                            End If
                        End If
                    Else
                        valaddressvalue = False
                        strone = ""
                    End If
                End If
            End If 'valid perfixlength
        End If
        ' strentaddr and the return value always match, and both are empty on every rejection
        ' path.
        strentaddr = strone
        Return strone
    End Function
    ''' <summary>
    ''' Pads every colon-separated group to four hex digits with leading zeros and rejoins them,
    ''' e.g. 'db8:1' gives '0db8:0001'. Empty groups and groups longer than four characters add
    ''' nothing. The only caller passes non-empty halves that checkforipv6_hexenry has already
    ''' accepted, so at least one group is produced before the trailing colon is cut.
    ''' </summary>
    Private Function insertzeros(ByVal str1 As String) As String
        Dim strl1 As String()
        Dim x As Integer
        Dim str2 As String
        insertzeros = ""
        strl1 = Split(str1, ":")
        ' A single group with no colon takes the else branch and is padded the same way.
        If UBound(strl1) > 0 Then
            For x = 0 To UBound(strl1)
                str2 = strl1(x)
                If Len(str2) > 0 And Len(str2) = 3 Then
                    str2 = "0" & str2
                    insertzeros = insertzeros & str2 & ":"
                ElseIf Len(str2) > 0 And Len(str2) = 2 Then
                    str2 = "00" & str2
                    insertzeros = insertzeros & str2 & ":"
                ElseIf Len(str2) > 0 And Len(str2) = 1 Then
                    str2 = "000" & str2
                    insertzeros = insertzeros & str2 & ":"
                ElseIf Len(str2) > 0 And Len(str2) = 4 Then
                    insertzeros = insertzeros & str2 & ":"

                End If
            Next
        Else
            str2 = str1
            If Len(str2) > 0 And Len(str2) = 3 Then
                str2 = "0" & str2
                insertzeros = str2 & ":"
            ElseIf Len(str2) > 0 And Len(str2) = 2 Then
                str2 = "00" & str2
                insertzeros = str2 & ":"
            ElseIf Len(str2) > 0 And Len(str2) = 1 Then
                str2 = "000" & str2
                insertzeros = str2 & ":"
            ElseIf Len(str2) > 0 And Len(str2) = 4 Then
                insertzeros = str2 & ":"


            End If
        End If
        ' Removes the colon appended after the last group.
        insertzeros = Left(insertzeros, Len(insertzeros) - 1)
    End Function
    ''' <summary>
    ''' Validates an address ending in '::' whose suffix is a prefix of exactly 64 followed by
    ''' 'EUI-64', e.g. '2001:db8::' with '64 eui-64', and returns its first four groups padded to
    ''' four hex digits. If the suffix, prefix or '::' test fails, the function value is never
    ''' assigned, so the caller receives Nothing; a failed group check instead returns an empty
    ''' string.
    ''' </summary>
    Private Function validateipv6address(ByVal strvalue, ByVal strvalue1) As String 'function to validate
        Dim strlen As Integer
        Dim intlen As Integer
        Dim strtwo() As String
        Dim strparts() As String
        Dim x As Integer
        Dim tempstr As String
        Dim tempstr1 As String
        Dim x1 As Integer
        Dim strone As String
        Dim strc As Integer
        Dim valaddressvalue As Boolean
        Dim validateipv6address5 As String

        validateipv6address5 = ""
        strone = ""
        valaddressvalue = False
        ' Chr(32) is a space, so '64 eui-64' splits into the prefix and the keyword. The keyword
        ' comparison below ignores case.
        strtwo = Split(strvalue1, Chr(32))
        If UBound(strtwo) > 0 Then 'do normal eui checks #If we only eui-64 then 
            If IsNumeric(strtwo(0)) = True Then
                prflen = strtwo(0)
                If UCase(strtwo(1)) = "EUI-64" And prflen = 64 Then
                    strc = InStrRev(strvalue, "::")
                    If strc > 0 Then 'check for normal eui-64

                        ' Cuts the last two characters on the assumption that they are the '::'. A
                        ' '::' anywhere else leaves an empty group after this cut, which the
                        ' length checks reject, so in effect only a trailing '::' is accepted.
                        tempstr = Mid(strvalue, 1, Len(strvalue) - 2)

                        strparts = Split(tempstr, ":")
                        ' Two to four groups may come before the '::', since the result is limited
                        ' to four groups. The first group must be exactly four characters starting
                        ' with 2-9 or a-e.
                        If UBound(strparts) > 0 And UBound(strparts) < 4 Then
                            intlen = Len(strparts(0))
                            strone = Left(strparts(0), 1)
                            valaddressvalue = strone Like "[2-9 a-e A-E]"
                            If valaddressvalue = True And intlen = 4 Then
                                For x = 0 To UBound(strparts)
                                    tempstr1 = strparts(x)
                                    strlen = Len(tempstr1)
                                    If strlen > 0 And strlen <= 4 Then
                                        For x1 = 1 To strlen
                                            strone = Left(tempstr1, 1)
                                            valaddressvalue = strone Like "[a-f 0-9 A-F]"
                                            If valaddressvalue = False Then
                                                Exit For
                                            Else
                                                tempstr1 = Right(tempstr1, Len(tempstr1) - 1)
                                            End If
                                        Next x1
                                    Else
                                        valaddressvalue = False
                                        Exit For
                                    End If
                                    If valaddressvalue = True Then
                                        tempstr1 = strparts(x)
                                        If Len(tempstr1) > 0 And Len(tempstr1) = 3 Then
                                            tempstr1 = "0" & tempstr1
                                            validateipv6address5 = validateipv6address5 & tempstr1 & ":"
                                        ElseIf Len(tempstr1) > 0 And Len(tempstr1) = 2 Then
                                            tempstr1 = "00" & tempstr1
                                            validateipv6address5 = validateipv6address5 & tempstr1 & ":"
                                        ElseIf Len(tempstr1) > 0 And Len(tempstr1) = 1 Then
                                            tempstr1 = "000" & tempstr1
                                            validateipv6address5 = validateipv6address5 & tempstr1 & ":"
                                        ElseIf Len(tempstr1) > 0 And Len(tempstr1) = 4 Then
                                            validateipv6address5 = validateipv6address5 & tempstr1 & ":"
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Next x
                            Else
                                valaddressvalue = False
                            End If
                        Else
                            ' A single group, such as '2001' in '2001::', goes through the same
                            ' first-character, length and hex checks.
                            If UBound(strparts) = 0 Then
                                intlen = Len(tempstr)
                                strone = Left(tempstr, 1)
                                valaddressvalue = strone Like "[2-9 a-e A-E]"
                                If valaddressvalue = True And intlen = 4 Then
                                    tempstr1 = tempstr
                                    strlen = Len(tempstr1)
                                    If strlen > 0 And strlen <= 4 Then
                                        For x1 = 1 To strlen
                                            strone = Left(tempstr1, 1)
                                            valaddressvalue = strone Like "[a-f 0-9 A-F]"
                                            If valaddressvalue = False Then
                                                Exit For
                                            Else
                                                tempstr1 = Right(tempstr1, Len(tempstr1) - 1)
                                            End If
                                        Next x1
                                    Else
                                        valaddressvalue = False
                                    End If
                                    If Len(tempstr) > 0 And Len(tempstr) = 3 Then
                                        tempstr = "0" & tempstr
                                        validateipv6address5 = validateipv6address5 & tempstr & ":"""
                                    ElseIf Len(tempstr) > 0 And Len(tempstr) = 2 Then
                                        tempstr = "00" & tempstr
                                        validateipv6address5 = validateipv6address5 & tempstr & ":"
                                    ElseIf Len(tempstr) > 0 And Len(tempstr) = 1 Then
                                        tempstr = "000" & tempstr
                                        validateipv6address5 = validateipv6address5 & tempstr & ":"
                                    ElseIf Len(tempstr) > 0 And Len(tempstr) = 4 Then
                                        validateipv6address5 = validateipv6address5 & tempstr & ":"
                                    End If
                                Else 'first nibble not ok
                                    valaddressvalue = False
                                End If
                            Else
                                valaddressvalue = False
                            End If


                        End If

                        ' After the trailing colon is removed, a length of 4, 9 or 14 means one,
                        ' two or three groups, and zero groups are appended to reach four. Four
                        ' groups (19 characters) are left unchanged. Example: '2001:db8::' gives
                        ' '2001:0db8', which becomes '2001:0db8:0000:0000'.
                        If valaddressvalue = True Then
                            validateipv6address5 = Left(validateipv6address5, Len(validateipv6address5) - 1)
                            If Len(validateipv6address5) > 0 And Len(validateipv6address5) = 9 Then
                                validateipv6address5 = validateipv6address5 & ":0000:0000"
                            ElseIf Len(validateipv6address5) > 0 And Len(validateipv6address5) = 4 Then
                                validateipv6address5 = validateipv6address5 & ":0000:0000:0000"
                            ElseIf Len(validateipv6address5) > 0 And Len(validateipv6address5) = 14 Then
                                validateipv6address5 = validateipv6address5 & ":0000"
                            End If
                            validateipv6address = validateipv6address5
                            strentaddr = validateipv6address5
                        Else
                            validateipv6address5 = ""
                            validateipv6address = validateipv6address5

                        End If
                    End If
                End If
            End If
        End If
    End Function
    Private Function validateipaddandmask(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim x As Integer
        Dim strvalue() As String
        Dim commandint As Integer
        If InStr(cmdval, "/") > 0 Then
            validateipaddandmask = False
        ElseIf condto_check_aplphanumeric(cmdval) = False Then
            validateipaddandmask = False
        Else
            strvalue = Split(cmdval, ".")
            commandint = UBound(strvalue)
            ' With fewer or more than four parts, the result stays at its default of False.
            If commandint = 3 Then
                For x = 0 To commandint
                    ' Reset for each part so that an empty part, which exits without setting a
                    ' value, leaves False.
                    validateipaddandmask = False
                    If Not strvalue(x) = "" Then
                        ' The text part is compared as a number, so leading zeros are accepted:
                        ' '010' counts as 10.
                        If strvalue(x) >= 0 And strvalue(x) <= 255 Then
                            validateipaddandmask = True
                        Else
                            validateipaddandmask = False
                            Exit For
                        End If
                    Else
                        Exit For
                    End If

                Next x
            End If
        End If
    End Function
    ''' <summary>
    ''' True only when every character is a digit (ASCII 48-57) or a dot (46). An empty string
    ''' returns False because the loop never runs. Each pass reads the first character of strl and
    ''' then drops it.
    ''' </summary>
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        Dim x As Integer
        Dim asciivalue As Integer
        Dim strval As String
        Dim strl As String
        condto_check_aplphanumeric = False
        strl = cmdval
        For x = 1 To Len(cmdval)
            strval = Left(strl, 1)
            'check is asciivalue
            asciivalue = Asc(strval)
            If (asciivalue >= 48 And asciivalue <= 57) Or asciivalue = 46 Then
                condto_check_aplphanumeric = True
            Else
                condto_check_aplphanumeric = False
                Exit For
            End If
            strl = Right(strl, Len(strl) - 1)
        Next x
    End Function
    ''' <summary>
    ''' Walks the text the same way as condto_check_aplphanumeric but accepts digits only, so '12'
    ''' passes while '1.2' or an empty string fails.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim x As Integer
        Dim asciivalue As Integer
        Dim strval As String
        Dim strl As String
        condtocheck_numeric = False
        strl = cmdval
        For x = 1 To Len(cmdval)
            strval = Left(strl, 1)
            'check is asciivalue
            asciivalue = Asc(strval)
            If asciivalue >= 48 And asciivalue <= 57 Then
                condtocheck_numeric = True
            Else
                condtocheck_numeric = False
                Exit For
            End If
            strl = Right(strl, Len(strl) - 1)
        Next x
    End Function
    ''' <summary>
    ''' Accepts ASCII digits and the letters A-Z and a-z. Any other character, such as '-' or a
    ''' space, stops the walk with False, and an empty string also returns False.
    ''' </summary>
    Private Function condtocheck_alphabetic(ByVal cmdval As String) As Boolean
        Dim x As Integer
        Dim asciivalue As Integer
        Dim strval As String
        Dim strl As String
        condtocheck_alphabetic = False
        strl = cmdval
        For x = 1 To Len(cmdval)
            strval = Left(strl, 1)
            'check is asciivalue
            asciivalue = Asc(strval)
            If (asciivalue >= 48 And asciivalue <= 57) Or (asciivalue >= 65 And asciivalue <= 90) Or (asciivalue >= 97 And asciivalue <= 122) Then
                condtocheck_alphabetic = True
            Else
                condtocheck_alphabetic = False
                Exit For
            End If
            strl = Right(strl, Len(strl) - 1)
        Next x
    End Function

End Module
