''' <summary>
''' Gates program startup on a license check done by native library routines, keeping per-user state
''' in registry values under a key named after PROGRAM_ID. Value "01" holds the time of the latest
''' call. Value "02" holds one of two spellings of a run label, and the one-l spelling marks a
''' failed or unfinished check. Value "03" holds when the countdown dialog was last shown. LicCheck
''' reads this state, calls the environment and license routines in order, then asks
''' NeedShowCountDown whether to show the dialog, whose result it returns.
''' </summary>
Module MTimeCheck
    Private Declare Function sShowCountDownDialog Lib "btm64si.dll" (ByVal szProgramID As String, ByVal sMode As String) As Boolean
    Private Declare Function swRegularLicenseCheck2 Lib "btm64si.dll" (ByVal szProgramID As String) As Boolean
    Private Declare Function sEnviromentInitialize Lib "btm64si.dll" (ByVal szProgramID As String, ByVal szTrialOnly As String, ByVal szTarget As String, ByVal szUseDay As String) As Boolean

    Public Const PROGRAM_ID = "BTKIT0010100SWCK2010"
    Public ReadOnly DefautDate As Date = "2010/03/01"

    Public Function LicCheck(ByVal isBootSequence As Boolean) As Boolean
        Dim sDateData As String
        Dim sRunType As String
        Dim sLastCheck As String
        Dim result1 As Boolean
        Dim result2 As Boolean

        Dim safeKey As Microsoft.Win32.RegistryKey
        Dim rkRegDemo As Microsoft.Win32.RegistryKey

        Try
            safeKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(("Software\CKIT\" + PROGRAM_ID), True)

            If safeKey Is Nothing Then
                safeKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(("Software\CKIT\" + PROGRAM_ID))
                safeKey.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                safeKey.SetValue("02", "Collection Kit")
                safeKey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                ' A new key gets the fixed default date as its last check, so the dialog shows on
                ' the first successful run.
                sLastCheck = CStr(DefautDate)
            Else
                sDateData = CStr(safeKey.GetValue("01", DefautDate))
                sRunType = CStr(safeKey.GetValue("02", "Colection Kit"))
                sLastCheck = CStr(safeKey.GetValue("03", DefautDate))
                Dim dtParseTmp As Date = CDate(sDateData)
                Dim tsUsedTime As TimeSpan = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - dtParseTmp
                ' At boot, if the previous check failed and the latest call was 0 to 30 seconds
                ' ago, the call is refused without reaching the library. For example, "01" stamped
                ' at 10:00:00 and now 10:00:20 gives 20 seconds, so False. A negative span, from a
                ' clock set back, falls through.
                If isBootSequence And sRunType = "Colection Kit" And tsUsedTime.TotalSeconds >= 0 And tsUsedTime.TotalSeconds <= 30 Then
                    LicCheck = False
                    Exit Function
                End If
            End If

            result1 = sEnviromentInitialize(PROGRAM_ID, "0", "SW2021/SW2022/SW2023", "30")
            If result1 = False Then
                ' Writes the one-l spelling as a failure mark, so a quick retry at boot is refused
                ' by the check above.
                safeKey.SetValue("02", "Colection Kit")
                LicCheck = False
                Exit Function
            End If

            result2 = swRegularLicenseCheck2(PROGRAM_ID)
            If result2 = False Then
                safeKey.SetValue("02", "Colection Kit")
                LicCheck = False
                Exit Function
            End If
            My.Computer.FileSystem.CreateDirectory("c:\Pririmex_SWUtility")

            ' Reached only after both native checks pass; the two-l spelling clears the failure
            ' mark.
            safeKey.SetValue("02", "Collection Kit")

            If Not NeedShowCountDown(CDate(sLastCheck)) Then
                LicCheck = True
                Exit Function
            End If

            ' Stamped before the dialog shows, so the dialog appears at most once per calendar
            ' day.
            safeKey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            LicCheck = sShowCountDownDialog(PROGRAM_ID, "0")
            Exit Function

        Catch
            ' Any exception marks failure, if the key exists, and returns False.
            rkRegDemo = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(("Software\CKIT\" + PROGRAM_ID), True)
            If Not (rkRegDemo Is Nothing) Then
                rkRegDemo.SetValue("02", "Colection Kit")
            End If
            LicCheck = False
        Finally
            ' Runs on every exit, including the early Exit Function paths, so "01" holds the
            ' latest call time that the 30-second rule reads.
            rkRegDemo = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(("Software\CKIT\" + PROGRAM_ID), True)
            If Not (rkRegDemo Is Nothing) Then
                rkRegDemo.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            End If
        End Try
    End Function

    Private Function NeedShowCountDown(ByVal lastCheckdate As Date) As Boolean
        ' Formatting and reparsing drops fractions of seconds. Subtracting midnight of the last
        ' check's date makes Days > 0 on any later calendar day: a last check at 23:00 and now
        ' 00:30 the next day gives 1 day 0.5 hours, so True.
        Dim tsDiff = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - lastCheckdate.Date

        Return tsDiff.Days > 0
    End Function
End Module
