Option Strict Off

Module LicenseSupport

    ''' <summary>
    ''' Sixteen hex characters stored as REG_SZ take 16 * 2 + 2 = 34 bytes (UTF-16 plus the
    ''' terminator). This matches the length every writer here passes to RegSetValueEx, and the read
    ''' buffers and the read length use the same size.
    ''' </summary>
    Private Const KEY_SIZE As Integer = 34

    Private Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Private Const REG_SZ As Integer = 1
    Private Const REG_CREATED_NEW_KEY As Integer = &H1
    Private Const REG_OPENED_EXISTING_KEY As Integer = &H2
    Private Const ERROR_SUCCESS As Integer = 0

    ''' <summary>
    ''' Trial length in days, added to the recorded start date in CheckLicense. A trial started at
    ''' noon UTC on day D expires at noon UTC on day D+14.
    ''' </summary>
    Private Const TRIAL_PERIOD As Integer = 14

    Public gTrialInfo As String
    Public gIsTrial As Boolean
    Public gIsExpired As Boolean
    Public gLicenseError As Boolean

    Public Function GetOwnerEmail() As String
        ' Gets the licensed owner's email address.
        Dim bError As Boolean = False

        ' "N/A" is returned when the settings document has no root, when the root has no
        ' Owner_Email attribute, when looking it up throws, or when its value is empty.
        If gAppSettingsXML.DocumentElement Is Nothing Then
            Return "N/A"
        End If

        Try
            ' This only probes for the attribute inside the Try, so a failure becomes bError. The
            ' value is looked up again below once the attribute is known to exist.
            Dim dummy As System.Xml.XmlNode = gAppSettingsXML.DocumentElement.Attributes.GetNamedItem("Owner_Email")
            If dummy Is Nothing Then
                bError = True
            End If
        Catch ex As Exception
            bError = True
        End Try

        If bError = True Then
            Return "N/A"
        Else
            Dim email As String = gAppSettingsXML.DocumentElement.Attributes.GetNamedItem("Owner_Email").Value

            If email = "" Then
                Return "N/A"
            Else
                Return email
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the same Owner_Email attribute on the settings root that GetOwnerEmail reads back,
    ''' and passes the settings file name along with it.
    ''' </summary>
    Public Sub SaveOwnerEmail(ByVal email As String)
        ' Saves the licensed owner's email address.
        SaveAttribute(gAppSettingsXML, gAppSettingsXML.DocumentElement, "Owner_Email", email, gAppSettingsFileName)
    End Sub

    ''' <summary>
    ''' The key is decoded as a Type 1 date and accepted only if it lies between now and two days
    ''' ahead in UTC. The key date is then stored in Type 2 form under the first CLSID key, and the
    ''' current time in Type 1 form under the second. isRegisteredCopy later requires the first date
    ''' to be at or after the second, which holds because the key date was not earlier than the
    ''' registration time. The result is True once both values are written, whether or not the
    ''' InprocServer32 subkeys are created.
    ''' </summary>
    Public Function RegisterApplication(ByVal key As String) As Boolean
        ' Given a registration key, returns whether or not this application could be registered.

        Dim lretval As Integer
        Dim hkey1 As Integer
        Dim disp1 As Integer
        Dim hkey2 As Integer
        Dim disp2 As Integer
        Dim subKey1 As Integer
        Dim subKey2 As Integer
        Dim subDisp As Integer
        Dim samDesired2 As Integer
        Dim registrationBasis As Date
        Dim encBasisType1 As String
        Dim encBasisType2 As String
        Dim retval As Boolean = False


        ' If the read positions yield no hex digits, or yield non-hex characters, the CLng
        ' conversion inside the reader raises an exception that reaches this method's caller.
        registrationBasis = ReadEncodedDateKeyType1(key)

        ' Use GMT.
        Dim basis As Date = Now.ToUniversalTime

        ' Suppose the current time is 10:00 UTC. A key decoding to 09:59 the same day is refused,
        ' and one decoding to 10:00 the next day is accepted.
        If registrationBasis < basis Then
            retval = False
        ElseIf registrationBasis > basis.AddDays(2) Then
            ' The basis can't be more than two days ahead of the current day.
            retval = False
        Else
            ' The two values use different encodings, so each must be read back with the matching
            ' reader: Type 2 for the first key and Type 1 for the second, as isRegisteredCopy
            ' does.
            encBasisType2 = GenerateEncodedDateKeyType2(registrationBasis)
            encBasisType1 = GenerateEncodedDateKeyType1(basis)

            ' Create a classes to hold the registration key and the inprocserver32 (for the
            ' enabled flag).

            lretval = RegCreateKeyEx(HKEY_CLASSES_ROOT, _
                "CLSID\{3813C747-79A5-45e4-A33E-7EA37D9CD546}", 0, "", 0, 0, samDesired2, hkey1, disp1)

            If lretval <> 0 Then
                retval = False
            Else
                lretval = RegCreateKeyEx(HKEY_CLASSES_ROOT, _
                    "CLSID\{B8CFD67E-B00C-471b-96C9-9EE9B27145E9}", 0, "", 0, 0, samDesired2, hkey2, disp2)

                If lretval <> 0 Then
                    retval = False
                Else
                    lretval = RegSetValueEx(hkey1, "", 0, REG_SZ, encBasisType2, Len(encBasisType2) * 2 + 2)
                    If lretval <> 0 Then
                        retval = False
                    Else
                        lretval = RegSetValueEx(hkey2, "", 0, REG_SZ, encBasisType1, Len(encBasisType1) * 2 + 2)
                        If lretval <> 0 Then
                            retval = False
                        Else
                            ' Now, create subkeys to hold the enabled flag.
                            retval = True

                            lretval = RegCreateKeyEx(hkey1, "InprocServer32", 0, "", 0, 0, samDesired2, subKey1, subDisp)
                            If lretval = 0 Then
                                RegCloseKey(subKey1)
                            End If

                            lretval = RegCreateKeyEx(hkey2, "InprocServer32", 0, "", 0, 0, samDesired2, subKey2, subDisp)
                            If lretval = 0 Then
                                RegCloseKey(subKey2)
                            End If

                        End If
                    End If

                    ' Each handle is closed only inside the branch where its create call
                    ' succeeded, so a failed create never leads to a close.
                    RegCloseKey(hkey2)
                End If

                RegCloseKey(hkey1)
            End If
        End If

        Return retval
    End Function

    ''' <summary>
    ''' A missing first key just means the copy is unregistered and sets no error. Once the first
    ''' key exists, an invalid license is reported through isInvalidLicense in three cases: the
    ''' second key cannot be opened, either value cannot be read, or the stored key date is earlier
    ''' than the stored registration time.
    ''' </summary>
    Public Function isRegisteredCopy(ByRef isInvalidLicense As Boolean) As Boolean
        ' Returns whether or not this copy of the application is registered.

        Dim lretval As Integer
        Dim lretval2 As Integer
        Dim hkey1 As Integer
        Dim hkey2 As Integer
        Dim value1Len As String = Space(KEY_SIZE)
        Dim value2Len As String = Space(KEY_SIZE)
        Dim lenSize As String = KEY_SIZE
        Dim lent As Integer
        Dim licenseError As Boolean = False
        Dim retv As Boolean

        ' Read the registration key.

        lretval = RegOpenKeyEx(HKEY_CLASSES_ROOT, "CLSID\{3813C747-79A5-45e4-A33E-7EA37D9CD546}", 0, 0, hkey1)
        If lretval <> 0 Then
            retv = False
        Else
            lretval2 = RegOpenKeyEx(HKEY_CLASSES_ROOT, "CLSID\{B8CFD67E-B00C-471b-96C9-9EE9B27145E9}", 0, 0, hkey2)
            If lretval2 <> 0 Then
                retv = False
                licenseError = True
            Else
                ' Values land in KEY_SIZE space-filled buffers and are decoded by fixed character
                ' positions no higher than 15, so trailing padding is never read.
                lretval = RegQueryValueEx(hkey1, "", 0, lent, value1Len, lenSize)
                lretval2 = RegQueryValueEx(hkey2, "", 0, lent, value2Len, lenSize)
                If Not ((lretval = 0) And (lretval2 = 0)) Then
                    retv = False
                    licenseError = True
                Else
                    ' This passes when the key date saved by RegisterApplication is at or after
                    ' the registration time saved with it. For example, a key dated one day after
                    ' registration passes.
                    If ReadEncodedDateKeyType2(value1Len) >= ReadEncodedDateKeyType1(value2Len) Then
                        retv = True
                    Else
                        retv = False
                        licenseError = True
                    End If
                End If
                RegCloseKey(hkey2)
            End If
            RegCloseKey(hkey1)
        End If

        isInvalidLicense = licenseError

        Return retv
    End Function

    ''' <summary>
    ''' isTrial is set when no valid registration is found. Trials are then tracked with two
    ''' start-date keys plus a last-access key that is rewritten with the current time on each call
    ''' unless an error path below skips it. expireDate stays Nothing unless a trial start date is
    ''' read or created.
    ''' </summary>
    Public Sub CheckLicense(ByRef isTrial As Boolean, ByRef isExpired As Boolean, ByRef licenseError As Boolean, ByRef expireDate As Date)
        ' Checks the registry to determine if we're a trial.

        Dim lretval As Integer
        Dim hkey1 As Integer
        Dim hkey2 As Integer
        Dim nHKey1A As Integer
        Dim value1Len As String = Space(KEY_SIZE)
        Dim value2Len As String = Space(KEY_SIZE)
        Dim value3Len As String = Space(KEY_SIZE)
        Dim lenSize As String = KEY_SIZE

        Dim lent As Integer
        Dim trialBeginning As Date
        Dim disp1 As Integer
        Dim disp2 As Integer
        Dim samDesired2 As Integer
        Dim lrc As Integer
        Dim lrd As Integer
        Dim valuet As Integer
        Dim valued As Integer
        Dim dummy As Integer
        Dim registered As Boolean = False

        licenseError = False
        expireDate = Nothing

        ' isExpired is passed in as isRegisteredCopy's isInvalidLicense. A damaged registration
        ' therefore arrives here as expired, and the trial checks below are skipped.
        isTrial = Not (isRegisteredCopy(isExpired))

        If (isTrial = True) And (isExpired = False) Then

            ' RegCreateKeyEx opens the key if it is present and creates it otherwise. disp1 and
            ' disp2 report which happened, and they choose the branch below.
            lretval = RegCreateKeyEx(HKEY_CLASSES_ROOT, "CLSID\{E2D4380D-4250-4058-B4FA-A824EE2A93BC}", 0, "", 0, 0, samDesired2, hkey1, disp1)
            If lretval <> 0 Then
                licenseError = True
            Else

                lretval = RegCreateKeyEx(HKEY_CLASSES_ROOT, "CLSID\{708B0ECA-266F-4aec-962B-B337FEC2FC3B}", 0, "", 0, 0, samDesired2, hkey2, disp2)
                If lretval <> 0 Then
                    licenseError = True
                Else
                    ' Both keys present means a trial was started earlier. The start date is
                    ' stored in Type 1 form in the first key and Type 2 form in the second, as the
                    ' new-trial branch writes them.
                    If (disp1 = REG_OPENED_EXISTING_KEY) And (disp2 = REG_OPENED_EXISTING_KEY) Then
                        ' We can look for the trial period.
                        lretval = RegQueryValueEx(hkey1, "", 0, lent, value1Len, lenSize)
                        lrc = lretval
                        If lrc <> 0 Then
                            licenseError = True
                        Else
                            lretval = RegQueryValueEx(hkey2, "", 0, lent, value2Len, lenSize)
                            lrd = lretval
                            If lrd <> 0 Then
                                licenseError = True
                            Else
                                trialBeginning = ReadEncodedDateKeyType1(value1Len)
                                ' Both encodings must decode to the same instant. Any difference
                                ' marks the trial expired.
                                If trialBeginning = ReadEncodedDateKeyType2(value2Len) Then
                                    ' Check to see if the trial expired.
                                    expireDate = DateAdd("d", TRIAL_PERIOD, trialBeginning)

                                    ' The comparison is in UTC, like every stored date and every
                                    ' current-time read in this module.
                                    If expireDate < Now.ToUniversalTime() Then
                                        isExpired = True
                                    Else
                                        ' We aren't expired yet.  Let's check some stuff, shall we?
                                        lretval = RegOpenKeyEx(HKEY_CLASSES_ROOT, "CLSID\{AE5A0BDD-2171-459f-87E2-1102ADCF2D80}", 0, 0, dummy)
                                        valuet = lretval
                                        ' A trial whose last-access key cannot be opened or read
                                        ' is an error. Setting registered skips the access-time
                                        ' write at the end, so the missing value is not recreated
                                        ' on this call.
                                        If valuet <> 0 Then
                                            licenseError = True
                                            registered = True
                                        Else
                                            lretval = RegQueryValueEx(dummy, "", 0, lent, value3Len, lenSize)
                                            valued = lretval
                                            If valued <> 0 Then
                                                licenseError = True
                                                registered = True
                                            Else
                                                ' A last-access time later than the current UTC
                                                ' clock means the clock now reads earlier than a
                                                ' previous call recorded, and that case is treated
                                                ' as expired.
                                                If ReadEncodedDateKeyType2(value3Len) > Now.ToUniversalTime() Then
                                                    isExpired = True
                                                    registered = True
                                                Else
                                                    isExpired = False
                                                End If
                                            End If
                                            RegCloseKey(dummy)
                                        End If
                                    End If
                                Else
                                    isExpired = True
                                End If
                            End If

                        End If
                    ElseIf (disp1 = REG_OPENED_EXISTING_KEY) Or (disp2 = REG_OPENED_EXISTING_KEY) Then
                        ' If only one of the trial keys existed, then somebody is screwing with us.
                        isExpired = True
                    Else
                        ' The keys didn't exist.  Create this thing.
                        isExpired = False

                        ' For a new trial, the start date is the current UTC time and the expiry
                        ' is TRIAL_PERIOD days after it.
                        Dim basis As Date = Now.ToUniversalTime()

                        expireDate = DateAdd("d", TRIAL_PERIOD, basis)

                        value1Len = GenerateEncodedDateKeyType1(basis)
                        value2Len = GenerateEncodedDateKeyType2(basis)

                        ' If the first write fails, the second write and both subkeys are skipped.
                        ' If only the second write fails, the subkeys are still created.
                        lretval = RegSetValueEx(hkey1, "", 0, REG_SZ, value1Len, Len(value1Len) * 2 + 2)
                        lrc = lretval
                        If lrc <> 0 Then
                            licenseError = True
                        Else
                            lretval = RegSetValueEx(hkey2, "", 0, REG_SZ, value2Len, Len(value2Len) * 2 + 2)
                            lrd = lretval
                            If lrd <> 0 Then
                                licenseError = True
                            End If

                            ' These calls overwrite disp1 and disp2, which are not read again
                            ' after the branch choice above.
                            lretval = RegCreateKeyEx(hkey1, "InprocServer32", 0, "", 0, 0, samDesired2, dummy, disp1)
                            If lretval = 0 Then
                                RegCloseKey(dummy)
                            End If

                            lretval = RegCreateKeyEx(hkey2, "InprocServer32", 0, "", 0, 0, samDesired2, dummy, disp2)
                            If lretval = 0 Then
                                RegCloseKey(dummy)
                            End If
                        End If
                    End If

                    RegCloseKey(hkey2)
                End If

                RegCloseKey(hkey1)
            End If
        End If

        ' Add the access time to the registry.
        If registered = False Then

            ' This also runs for registered copies. Failures while writing the access time count
            ' as a license error only for trial copies.
            lretval = RegCreateKeyEx(HKEY_CLASSES_ROOT, "CLSID\{AE5A0BDD-2171-459f-87E2-1102ADCF2D80}", 0, "", 0, 0, samDesired2, nHKey1A, disp1)

            If lretval <> ERROR_SUCCESS Then
                If isTrial = True Then
                    licenseError = True
                End If
            Else

                ' The current UTC time is saved in Type 2 form, which is the form the last-access
                ' check reads back on the next call.
                value3Len = GenerateEncodedDateKeyType2(Now.ToUniversalTime)

                lretval = RegSetValueEx(nHKey1A, "", 0, REG_SZ, value3Len, Len(value3Len) * 2 + 2)

                If lretval <> ERROR_SUCCESS Then
                    If isTrial = True Then
                        licenseError = True
                    End If
                Else
                    lretval = RegCreateKeyEx(nHKey1A, "InprocServer32", 0, "", 0, 0, samDesired2, dummy, disp1)
                    If lretval = 0 Then
                        RegCloseKey(dummy)
                    End If
                End If
                RegCloseKey(nHKey1A)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds 16 hex characters by placing the seven hex digits of the ComputeSeconds count at
    ''' fixed positions and filling the rest with random digits. For example, seconds in hex
    ''' "1A2B3C4" put C at position 2, A at 5, 1 at 6, 4 at 8, B at 10, 2 at 12 and 3 at 14.
    ''' ReadEncodedDateKeyType1 gathers those positions back into "1A2B3C4".
    ''' </summary>
    Private Function GenerateEncodedDateKeyType1(ByVal basis As Date) As String
        ' Encode the date basis into a pseudo-random text string.  Date encoding mechanism
        ' Type #1.

        Dim encBasis As String
        Dim basisValue As Long
        Dim basisStr As String
        Dim randStr(15) As String

        ' Only the first seven hex digits are placed, so an exact round trip needs a seven-digit
        ' count. With a shorter string, Mid$ past its end gives empty pieces and a shorter result.
        basisValue = ComputeSeconds(basis)
        basisStr = Hex$(basisValue)

        ' Randomize reseeds from the system timer so the filler differs between calls. Int(16 *
        ' Rnd()) yields 0 to 15, which is exactly one hex digit.
        Randomize()
        ' Load the randStr with pseudo-random data.
        randStr(0) = Hex$(Int(16 * Rnd()))
        randStr(1) = Mid$(basisStr, 6, 1)
        randStr(2) = Hex$(Int(16 * Rnd()))
        randStr(3) = Hex$(Int(16 * Rnd()))
        randStr(4) = Mid$(basisStr, 2, 1)
        randStr(5) = Mid$(basisStr, 1, 1)
        randStr(6) = Hex$(Int(16 * Rnd()))
        randStr(7) = Mid$(basisStr, 7, 1)
        randStr(8) = Hex$(Int(16 * Rnd()))
        randStr(9) = Mid$(basisStr, 4, 1)
        randStr(10) = Hex$(Int(16 * Rnd()))
        randStr(11) = Mid$(basisStr, 3, 1)
        randStr(12) = Hex$(Int(16 * Rnd()))
        randStr(13) = Mid$(basisStr, 5, 1)
        randStr(14) = Hex$(Int(16 * Rnd()))
        randStr(15) = Hex$(Int(16 * Rnd()))

        encBasis = randStr(0) & randStr(1) & randStr(2) & randStr(3) & randStr(4) & randStr(5) & _
            randStr(6) & randStr(7) & randStr(8) & randStr(9) & randStr(10) & randStr(11) & _
            randStr(12) & randStr(13) & randStr(14) & randStr(15)

        GenerateEncodedDateKeyType1 = encBasis
    End Function

    ''' <summary>
    ''' Uses the same scheme with different positions. For "1A2B3C4", the digits land as 2 at
    ''' position 1, 1 at 4, 4 at 6, A at 9, B at 10, C at 13 and 3 at 15, with random digits
    ''' elsewhere.
    ''' </summary>
    Private Function GenerateEncodedDateKeyType2(ByVal basis As Date) As String
        ' Encode the date basis into a pseudo-random text string.  Date encoding mechanism
        ' Type #2.

        Dim encBasis As String
        Dim basisValue As Long
        Dim basisStr As String
        Dim randStr(15) As String

        basisValue = ComputeSeconds(basis)
        basisStr = Hex$(basisValue)

        Randomize()
        ' Load the randStr with pseudo-random data.
        randStr(0) = Mid$(basisStr, 3, 1)
        randStr(1) = Hex$(Int(16 * Rnd()))
        randStr(2) = Hex$(Int(16 * Rnd()))
        randStr(3) = Mid$(basisStr, 1, 1)
        randStr(4) = Hex$(Int(16 * Rnd()))
        randStr(5) = Mid$(basisStr, 7, 1)
        randStr(6) = Hex$(Int(16 * Rnd()))
        randStr(7) = Hex$(Int(16 * Rnd()))
        randStr(8) = Mid$(basisStr, 2, 1)
        randStr(9) = Mid$(basisStr, 4, 1)
        randStr(10) = Hex$(Int(16 * Rnd()))
        randStr(11) = Hex$(Int(16 * Rnd()))
        randStr(12) = Mid$(basisStr, 6, 1)
        randStr(13) = Hex$(Int(16 * Rnd()))
        randStr(14) = Mid$(basisStr, 5, 1)
        randStr(15) = Hex$(Int(16 * Rnd()))

        encBasis = randStr(0) & randStr(1) & randStr(2) & randStr(3) & randStr(4) & randStr(5) & _
            randStr(6) & randStr(7) & randStr(8) & randStr(9) & randStr(10) & randStr(11) & _
            randStr(12) & randStr(13) & randStr(14) & randStr(15)

        GenerateEncodedDateKeyType2 = encBasis
    End Function

    ''' <summary>
    ''' The characters at those positions are joined into a hex string and parsed with the &amp;H
    ''' prefix. That many seconds are then added to the same origin that ComputeSeconds measures
    ''' from, which reverses GenerateEncodedDateKeyType2.
    ''' </summary>
    Private Function ReadEncodedDateKeyType2(ByVal encDateKey As String) As Date
        ' Reads a type 2 encoded date from the registration key.  A type 2 date has the decode order:
        ' 4, 9, 1, 10, 15, 13, 6

        Dim basis As Date = #6/9/2001 1:15:23 PM#
        Dim secondsVal As String
        Dim seconds As Long
        Dim results As Date

        secondsVal =  _
            Mid$(encDateKey, 4, 1) & Mid$(encDateKey, 9, 1) & Mid$(encDateKey, 1, 1) & _
            Mid$(encDateKey, 10, 1) & Mid$(encDateKey, 15, 1) & Mid$(encDateKey, 13, 1) & _
            Mid$(encDateKey, 6, 1)

        ' Empty or non-hex input makes this conversion raise an exception instead of returning a
        ' date.
        seconds = CLng("&H" & secondsVal)

        results = DateAdd("s", seconds, basis)

        ReadEncodedDateKeyType2 = results

    End Function

    ''' <summary>
    ''' Mirrors ReadEncodedDateKeyType2 using the Type 1 positions. For example, characters gathered
    ''' as "1A2B3C4" become that many seconds after the origin.
    ''' </summary>
    Private Function ReadEncodedDateKeyType1(ByVal encDateKey As String) As Date
        ' Reads a type 1 encoded date from the registration key.  A type 1 date has the decode order:
        ' 6, 5, 12, 10, 14, 2, 8

        Dim basis As Date = #6/9/2001 1:15:23 PM#
        Dim secondsVal As String
        Dim seconds As Long
        Dim results As Date

        secondsVal = Mid$(encDateKey, 6, 1) & _
            Mid$(encDateKey, 5, 1) & _
            Mid$(encDateKey, 12, 1) & _
            Mid$(encDateKey, 10, 1) & _
            Mid$(encDateKey, 14, 1) & _
            Mid$(encDateKey, 2, 1) & _
            Mid$(encDateKey, 8, 1)

        ' Parses the gathered characters as hexadecimal, the same way the Type 2 reader does.
        seconds = CLng("&H" & secondsVal)
        results = DateAdd("s", seconds, basis)

        ReadEncodedDateKeyType1 = results

    End Function

    Private Function ComputeSeconds(ByVal basis As Date) As Long
        ' Computes the number of seconds between 6/9/2001 1:15:23 PM and basis.
        Dim results As Long
        ' This origin must match the one hard-coded in both readers, or every decoded date shifts
        ' by the difference.
        Dim origin As Date = #6/9/2001 1:15:23 PM#

        ' DateDiff counts whole seconds, and a date before the origin gives a negative count.
        results = DateDiff("s", origin, basis)

        ComputeSeconds = results
    End Function

End Module
