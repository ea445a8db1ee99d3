<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives a program's own form as a user would: creates and shows it so its Load runs, calls
''' its handlers, pumps events, and answers message boxes (recording their text).
''' </summary>
Public Module Ui
    Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>Steps run on a modal dialog, each until it returns True.</summary>
    Public ReadOnly DialogSteps As New List(Of Func(Of Form, Boolean))
    Private WithEvents mWatch As Timer
    Private mInStep As Boolean
    Private mWatchThread As Threading.Thread

    ''' <summary>Gives the test its own recorder folder; the engine creates the default recorders there.</summary>
    Public Function NewDrives() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "nmsdvd-test-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("NMSDVD_DRIVES", root)
        Messages.Clear()
        Answers.Clear()
        DialogSteps.Clear()
        ' Mono's file dialogs fall back to the Desktop folder and stop when it is missing, and
        ' fail once their recently-used list is left with stray text after a shorter rewrite.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        IO.File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".recently-used"))
        ' A forms timer ticks on the thread that made it, and tests may run on another thread.
        If mWatchThread IsNot Threading.Thread.CurrentThread Then
            mWatchThread = Threading.Thread.CurrentThread
            mWatch = New Timer With {.Interval = 20}
            mWatch.Start()
        End If
        Return root
    End Function

    Private Sub mWatch_Tick(sender As Object, e As EventArgs) Handles mWatch.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Any).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf f.Modal AndAlso Not mInStep AndAlso DialogSteps.Count > 0 Then
                ' Run outside the tick: a message box the step opens needs the timer.
                mInStep = True
                Dim dialog As Form = f
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        If DialogSteps(0)(dialog) Then DialogSteps.RemoveAt(0)
                                                    Finally
                                                        mInStep = False
                                                    End Try
                                                End Sub))
            End If
        Next
    End Sub

    ''' <summary>Creates a program's (Friend) form by its full name and shows it.</summary>
    Public Function Show(typeName As String, assemblyName As String) As Form
        Dim form As Form = CType(Activator.CreateInstance(Type.GetType(typeName & ", " & assemblyName, True), True), Form)
        form.Show()
        Pump(Function() False, 200)
        Return form
    End Function

    Public Function [Get](o As Object, name As String) As Object
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Any)
            If p IsNot Nothing Then Return p.GetValue(o)
            Dim f As FieldInfo = t.GetField(name, Any)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(o.GetType().Name, name)
    End Function

    ''' <summary>Presses Ctrl+X (cut) in a text box, as its command-key handling gets the key; the window must stay open.</summary>
    Public Sub CutKeepsTheWindowOpen(form As Form, box As String)
        [Call]([Get](form, box), "ProcessCmdKey", New Message(), Keys.Control Or Keys.X)
        Assert.True(form.Visible)
    End Sub

    ''' <summary>Asserts that these controls or menu items of the form are disabled.</summary>
    Public Sub AssertOff(form As Form, ParamArray names() As String)
        For Each name As String In names
            Assert.False(CType([Get](form, name), Object).Enabled, name)
        Next
    End Sub

    Public Function Text(o As Object, name As String) As String
        Return CType([Get](o, name), Control).Text
    End Function

    ''' <summary>Calls a handler of the form; with no arguments it gets (form, EventArgs.Empty).</summary>
    Public Function [Call](o As Object, method As String, ParamArray args() As Object) As Object
        If args.Length = 0 Then args = New Object() {o, EventArgs.Empty}
        Dim m As MethodInfo = o.GetType().GetMethods(Any).First(Function(x) x.Name = method AndAlso x.GetParameters().Length = args.Length)
        Try
            Return m.Invoke(o, args)
        Catch e As TargetInvocationException
            Throw e.InnerException
        End Try
    End Function

    Public Sub Pump(until As Func(Of Boolean), Optional ms As Integer = 15000)
        Dim [end] As Date = Date.Now.AddMilliseconds(ms)
        Do While Date.Now < [end]
            Application.DoEvents()
            If until() Then Return
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Waits until a message box with this text has been shown.</summary>
    Public Sub WaitMessage(text As String, Optional ms As Integer = 15000)
        Pump(Function() Messages.Any(Function(m) m.Contains(text)), ms)
        Assert.Contains(Messages, Function(m) m.Contains(text))
    End Sub

    ''' <summary>Like NewDrives, but the folder holds only the reader: no writer at all.</summary>
    Public Function ReaderOnly() As String
        Dim root As String = NewDrives()
        Call New SelviTor.NMSDVDNet.DVDEngine().Initialize(False)
        Directory.Delete(Path.Combine(root, "1"), True)
        Directory.Delete(Path.Combine(root, "2"), True)
        Return root
    End Function

    ''' <summary>Sets a line of a recorder's recorder.txt, e.g. ("1", "media", "CD-R").</summary>
    Public Sub SetRecorder(root As String, folder As String, key As String, value As String)
        Dim file As String = Path.Combine(root, folder, "recorder.txt")
        IO.File.WriteAllLines(file, IO.File.ReadAllLines(file).Select(Function(l) If(l.StartsWith(key & "="), key & "=" & value, l)).ToArray())
    End Sub

    ''' <summary>Puts a data session holding an ISO 9660 + Joliet image of the given files on a recorder's disc.</summary>
    Public Sub AddDataSession(root As String, folder As String, session As Integer, ParamArray files() As String)
        Dim dir As String = Path.Combine(root, folder)
        Dim list As String = Path.Combine(dir, "tracks.txt")
        Dim lines = IO.File.ReadAllLines(list).Where(Function(l) Not l.StartsWith("#")).ToList()
        Dim lba As Long = 0
        For Each l As String In lines
            Dim f() As String = l.Split(" "c)
            lba = Math.Max(lba, CLng(f(3)) + CLng(f(4)))
        Next
        Dim builder As New DiscUtils.Iso9660.CDBuilder With {.UseJoliet = True, .VolumeIdentifier = "SESSION" & session}
        For Each file As String In files
            builder.AddFile(file, System.Text.Encoding.ASCII.GetBytes("data of " & file))
        Next
        Dim name As String = "track" & (lines.Count + 1).ToString("00") & ".iso"
        builder.Build(Path.Combine(dir, name))
        Dim blocks As Long = (New FileInfo(Path.Combine(dir, name)).Length + 2047) \ 2048
        IO.File.AppendAllText(list, String.Format("{0} {1} data {2} {3} {4}" & vbLf, lines.Count + 1, session, lba, blocks, name))
    End Sub

    ''' <summary>Answers the next file or folder dialog (Mono's) with this path, as a user types or picks it and clicks OK.</summary>
    Public Sub Choose(path As String)
        DialogSteps.Add(Function(dlg)
                            Dim owner As Object = [Get](dlg, "owner")
                            If TypeOf owner Is FolderBrowserDialog Then
                                CType(owner, FolderBrowserDialog).SelectedPath = path
                                CType([Get](owner, "okButton"), Button).PerformClick()
                            Else
                                CType([Get](owner, "fileNameComboBox"), ComboBox).Text = path
                                CType([Get](owner, "openSaveButton"), Button).PerformClick()
                            End If
                            Return True
                        End Function)
    End Sub
End Module
