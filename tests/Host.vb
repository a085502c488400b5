Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

''' <summary>
''' Plays the host's and the user's part around the add-in's forms: opens drawings in the host's
''' stand-in, writes the settings files beside the add-in, pumps the message loop and answers the
''' dialogs and message boxes that open, from a watch thread.
''' </summary>
Module Host

    Public ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly IniPath As String = IO.Path.Combine(BaseDir, "SWDrawQRCodeSetting.ini")
    Public ReadOnly XmlPath As String = IO.Path.Combine(BaseDir, "WelteTec.xml")
    Public ReadOnly LicenceKey As String = "Software\CKIT\" & PROGRAM_ID

    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private UiThread As Threading.Thread

    Private Declare Function XOpenDisplay Lib "libX11" (Name As IntPtr) As IntPtr

    ''' <summary>
    ''' Runs a test's body on the one thread that owns every form, as the host's own thread would,
    ''' and closes what it left open.
    ''' </summary>
    Sub OnUiThread(Body As Action)
        SyncLock Work
            If UiThread Is Nothing Then
                ' Xvfb resets when its last client leaves and refuses connections meanwhile; a
                ' connection held from the start keeps it up for the forms' own.
                For Attempt As Integer = 1 To 50
                    If XOpenDisplay(IntPtr.Zero) <> IntPtr.Zero Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                UiThread = New Threading.Thread(Sub()
                                                    For Each Item As Action In Work.GetConsumingEnumerable()
                                                        Item()
                                                    Next
                                                End Sub) With {.IsBackground = True}
                UiThread.SetApartmentState(Threading.ApartmentState.STA)
                UiThread.Start()
            End If
        End SyncLock
        Dim Failure As Exception = Nothing
        Dim Done As New Threading.ManualResetEventSlim
        Work.Add(Sub()
                     Try
                         Body()
                     Catch ex As Exception
                         Failure = ex
                     End Try
                     Try
                         For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
                             Open.Dispose()
                         Next
                         Pump()
                     Catch ex As Exception
                         Failure = If(Failure, ex)
                     Finally
                         Done.Set()
                     End Try
                 End Sub)
        If Not Done.Wait(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException("The test's forms did not finish within a minute.")
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>The sample drawing, with Settings lines put before its own.</summary>
    Function OpenDrawing(ParamArray Settings() As String) As SldWorks
        Dim FileName As String = IO.Path.Combine(BaseDir, "sample.drw")
        If Settings.Length > 0 Then
            FileName = IO.Path.Combine(BaseDir, "test.drw")
            IO.File.WriteAllText(FileName, String.Join(vbLf, Settings) & vbLf & IO.File.ReadAllText(IO.Path.Combine(BaseDir, "sample.drw")))
        End If
        Dim swApp As New SldWorks
        swApp.OpenDoc6(FileName, swDocumentTypes_e.swDocDRAWING, 0, "", 0, 0)
        Return swApp
    End Function

    ''' <summary>The names to encode in the ini, and no settings XML.</summary>
    Sub SetNames(ParamArray Names() As String)
        IO.File.WriteAllLines(IniPath, Names.Select(Function(n) "PropertyName=" & n), Text.Encoding.UTF8)
        IO.File.Delete(XmlPath)
    End Sub

    ''' <summary>The dialog as the command opens it, once its Shown setup has run.</summary>
    Function OpenDialog(swApp As SldWorks, Optional Addin As SwAddin = Nothing) As Form_SWDrawQRCode
        Dim Dialog As New Form_SWDrawQRCode(swApp, If(Addin, New SwAddin), 0)
        Dialog.Show()
        Pump()
        Return Dialog
    End Function

    Sub Pump()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>
    ''' Presses Key on Target as the message loop hands it on: dialog keys first, then the control
    ''' and, through KeyPreview, its form.
    ''' </summary>
    Sub PressKey(Target As Control, Key As Keys)
        Dim WndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each Msg As Integer In {&H100, &H101}
            Dim KeyMessage As Message = Message.Create(Target.Handle, Msg, New IntPtr(Key), IntPtr.Zero)
            If Not Target.PreProcessMessage(KeyMessage) Then WndProc.Invoke(Target, {KeyMessage})
        Next
        Pump()
    End Sub

    Function Grid(Dialog As Form_SWDrawQRCode) As String()
        Return Dialog.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & "=" & CStr(r.Cells(1).Value)).ToArray()
    End Function

    ''' <summary>
    ''' Runs Act once on each form of the named type that opens while the watch runs; dispose it to
    ''' stop. The watch runs on its own thread and posts Act to the form's message queue, so that
    ''' whatever loop is pumping then, a nested dialog's too, runs it.
    ''' </summary>
    Function Whenever(TypeName As String, Act As Action(Of Form)) As IDisposable
        Dim Seen As New HashSet(Of Form)
        Return New Threading.Timer(
            Sub(State)
                SyncLock Seen
                    Try
                        For Each Open As Form In Application.OpenForms.Cast(Of Form).ToArray()
                            If Open.GetType().Name = TypeName AndAlso Open.Visible AndAlso Seen.Add(Open) Then Open.BeginInvoke(Act, Open)
                        Next
                    Catch ex As Exception
                        ' The list changed or the form went while it was read; the next round looks again.
                    End Try
                End SyncLock
            End Sub, Nothing, 20, 20)
    End Function

    ''' <summary>Records the text of each message box and clicks its button Answer.</summary>
    Function AnswerMessages(Texts As List(Of String), Optional Answer As String = "OK") As IDisposable
        Return Whenever("MessageBoxForm",
                        Sub(Box)
                            Texts.Add(CStr(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box)))
                            ' Off the screen, the box uncovers nothing as it closes, as a dialog with saved bits would not.
                            Box.Location = New Point(-10000, -10000)
                            Box.Controls.OfType(Of Button).First(Function(b) b.Text = Answer).PerformClick()
                        End Sub)
    End Function

    ''' <summary>The QR code's text in a picture, read as a scanner would.</summary>
    Function Decode(Picture As Bitmap) As String
        Dim Scale As Integer = Math.Max(1, 300 \ Picture.Width)
        Using Large As New Bitmap(Picture.Width * Scale, Picture.Height * Scale)
            Using g As Graphics = Graphics.FromImage(Large)
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
                g.DrawImage(Picture, 0, 0, Large.Width, Large.Height)
            End Using
            Dim Reader As New ZXing.BarcodeReader
            Reader.Options.TryHarder = True
            Reader.Options.PossibleFormats = {ZXing.BarcodeFormat.QR_CODE}
            Dim Result As ZXing.Result = Reader.Decode(Large)
            Return If(Result Is Nothing, Nothing, Result.Text)
        End Using
    End Function

End Module
