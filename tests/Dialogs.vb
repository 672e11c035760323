Imports System.Reflection
Imports System.Threading

' The forms and GDI+ are not safe to drive from two tests at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test on its own STA thread, where the program's default form instances live, and answers
''' the modal forms the program opens there: a message box's text is logged and the box closed, the
''' activation dialog is logged and left by "继续试用", and any other form goes to the next step.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Public Shared ReadOnly SettingsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\BatchMetaSettings.xml"
    Public ReadOnly Log As New List(Of String)
    Private ReadOnly steps As Queue(Of Action(Of Form))
    Private ReadOnly handled As New HashSet(Of Form)
    Private ReadOnly timer As New System.Windows.Forms.Timer With {.Interval = 50}

    Sub New(ParamArray steps() As Action(Of Form))
        Me.steps = New Queue(Of Action(Of Form))(steps)
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Shared Sub Run(body As Action)
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("a dialog was left open")
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ''' <summary>A new empty folder holding the given empty files (relative paths), for a test's own use.</summary>
    Shared Function Folder(ParamArray files() As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "mp-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f In files
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, f)))
            File.WriteAllText(Path.Combine(dir, f), "")
        Next
        Return dir
    End Function

    ''' <summary>Shows the main form as the program does, by default with no saved field settings.</summary>
    Function Main(Optional keepSettings As Boolean = False) As Form1
        If Not keepSettings Then File.Delete(SettingsPath)
        Dim form = Global.MetaProperty.My.MyProject.Forms.Form1
        form.Show()
        Return form
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        Dim form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f))
        If form Is Nothing Then Return
        handled.Add(form)
        ' A dialog is shown again by the same form object, perhaps before the next tick.
        Dim forget As EventHandler = Nothing
        forget = Sub()
                     handled.Remove(form)
                     RemoveHandler form.VisibleChanged, forget
                 End Sub
        AddHandler form.VisibleChanged, forget
        Dim answer As Action
        If TypeOf form Is FrmReg Then
            Log.Add("FrmReg")
            answer = AddressOf DirectCast(form, FrmReg).BtnTest.PerformClick
        ElseIf form.GetType().Name = "MessageBoxForm" Then
            Log.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
            answer = AddressOf form.Close
        ElseIf steps.Count > 0 Then
            Dim stepNow = steps.Dequeue()
            answer = Sub() stepNow(form)
        Else
            Log.Add(form.Text)
            answer = AddressOf form.Close
        End If
        ' Posted, so that a dialog the answer opens in turn is answered by a later tick.
        form.BeginInvoke(answer)
    End Sub

    ''' <summary>Types the paths into an open-file dialog and confirms it.</summary>
    Shared Sub Pick(dialog As Form, ParamArray paths() As String)
        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.StartsWith("图片文件")).Text = String.Join(" ", paths.Select(Function(p) """" & p & """"))
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
    End Sub

    ''' <summary>Fills the folder dialog (FrmFolder) and presses "确定".</summary>
    Shared Sub ChooseFolder(dialog As Form, folder As String, subfolders As Boolean)
        dialog.Controls("txtFolder").Text = folder
        DirectCast(dialog.Controls("chkSubFolder"), CheckBox).Checked = subfolders
        DirectCast(dialog.Controls("btnOK"), Button).PerformClick()
    End Sub

    ''' <summary>The paths in the main form's file list.</summary>
    Shared Function Items(main As Form1) As String()
        Return main.ListBox1.Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>Drops the paths onto the main form's file list.</summary>
    Shared Sub Drop(main As Form1, ParamArray paths() As String)
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.ListBox1, {e})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
