' Collects JPEG and TIFF paths into ListBox1 from drag-and-drop, a file dialog or a folder scan.
' On Apply it either writes the ticked tag values into each listed file or, when the second tab is
' selected, passes each file to RemoveAllWritableProperties. While gIsReg is False, every path
' that adds files stops once the list holds more than one item and opens FrmReg. Checkbox and
' textbox states on TabPage1 are serialized to an XML file in local application data when the form
' closes, and restored from it at load after the registration check.
Imports System.IO
Imports System.Xml.Serialization

Public Class Form1
    ''' <summary>
    ''' Folder scanned by BtnAddFolderFiles_Click once FrmFolder returns OK. The drag-drop handler
    ''' sets it before calling that handler, and a completed scan resets it to an empty string.
    ''' </summary>
    Public strFolder As String = ""
    ''' <summary>
    ''' Selects a recursive scan of strFolder when True, or a scan of its top level only when False.
    ''' </summary>
    Public bAddSubFolder As Boolean = True
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gIsReg = False
        Me.Text = "批量图片属性元数据修改工具 - 0.71"
        strRegCode = My.Settings.RegCode
        ' Only a stored code longer than 10 characters is checked against GetSerialNumber(). A
        ' shorter or empty setting leaves gIsReg False, so the registration dialog opens.
        If Len(strRegCode) > 10 Then
            gIsReg = VerifyReg1(strRegCode, GetSerialNumber())
        End If
        If gIsReg = False Then
            FrmReg.ShowDialog()
        End If
        ' Runs after the dialog, so saved field values are restored however the dialog was closed.
        LoadSettingsFromXml()
    End Sub

    Private Sub ListBox1_DragDrop(sender As Object, e As DragEventArgs) Handles ListBox1.DragDrop
        If Not gIsReg Then
            ' The limit is tested once, against the list as it stood before this drop, and not
            ' again inside the loop below.
            If ListBox1.Items.Count > 1 Then
                MsgBox("未激活版本每次只能处理不超过2个文件！", vbInformation, "批量图片属性元数据修改工具")
                FrmReg.ShowDialog()
                Exit Sub
            End If
        End If
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        For Each filePath As String In files
            Dim isFile As Boolean = IsImageFile(filePath)
            If isFile Then
                ' A duplicate only shows the message. With isFile cleared, the ElseIf below is
                ' also false for a file path, so nothing is added.
                If ListBox1.Items.IndexOf(filePath) >= 0 Then
                    MsgBox("文件已经存在于列表中！", vbInformation, "批量图片属性元数据修改工具")
                    isFile = False
                End If
            End If
            If isFile Then
                    ListBox1.Items.Add(filePath)
            ElseIf Directory.Exists(filePath) Then
                ' A dropped folder goes through the folder button handler, which still asks
                ' FrmFolder for confirmation before scanning.
                strFolder = filePath
                Me.BtnAddFolderFiles_Click(sender, e)
            End If
        Next
    End Sub

    Private Sub ListBox1_DragEnter(sender As Object, e As DragEventArgs) Handles ListBox1.DragEnter
        ' For non-file data Effect stays at its default, which refuses the drop, so DragDrop only
        ' receives file lists.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub ChkCopyRight_CheckedChanged(sender As Object, e As EventArgs) Handles ChkCopyRight.CheckedChanged, ChkAuthor.CheckedChanged, ChkBZ.CheckedChanged, TabControl1.SelectedIndexChanged, ChkCaption.CheckedChanged, ChkSubject.CheckedChanged, chkSoftwareTag.CheckedChanged
        ' Tab index 1 is the removal mode and needs no ticked box. On the other tab, Apply is
        ' enabled only while at least one of the six boxes is ticked. Because the tab change is
        ' also wired here, switching tabs re-evaluates the button.
        BtnApply.Enabled = If(TabControl1.SelectedIndex = 1, True, ChkCopyRight.Checked OrElse ChkAuthor.Checked OrElse ChkBZ.Checked OrElse ChkCaption.Checked OrElse ChkSubject.Checked OrElse chkSoftwareTag.Checked)
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        If ListBox1.Items.Count = 0 Then
            MsgBox("没有待处理文件！", vbInformation, "批量图片属性元数据修改工具")
            Exit Sub
        End If
        ' Disabled before the loop, with the tabs whose boxes would enable it again, because
        ' DoEvents below lets clicks through. Without this a second batch could start mid-run.
        BtnApply.Enabled = False
        TabControl1.Enabled = False
        For i = 0 To ListBox1.Items.Count - 1
            ' The type is read from the file contents, so a file whose extension passed
            ' IsImageFile but whose data is neither format is skipped here.
            Dim fileType As String = GetRealImageType(ListBox1.Items(i))
            If Not (fileType.Equals("JPEG") OrElse fileType.Equals("TIFF")) Then
                MsgBox(ListBox1.Items(i) & "不是合法的JPEG或TIFF文件，跳过处理！", vbInformation, "批量图片属性元数据修改工具")
                GoTo NEXT_LOOP
            End If
            If TabControl1.SelectedIndex = 1 Then
                RemoveAllWritableProperties(ListBox1.Items(i))
            Else
                Dim propertiesToAdd As New Dictionary(Of Integer, String)
                ' Each ticked box adds one numeric property ID mapped to its textbox text. The six
                ' IDs are distinct, so Add never meets a duplicate key.
                If ChkCopyRight.Checked Then propertiesToAdd.Add(33432, txtCopyRight.Text)
                If ChkAuthor.Checked Then propertiesToAdd.Add(315, txtAuthor.Text)
                If ChkBZ.Checked Then propertiesToAdd.Add(40092, txtBZ.Text)
                If ChkCaption.Checked Then propertiesToAdd.Add(270, txtCaption.Text)
                If ChkSubject.Checked Then propertiesToAdd.Add(40094, txtSubject.Text)
                If chkSoftwareTag.Checked Then propertiesToAdd.Add(305, txtSoftwareTag.Text)
                If propertiesToAdd.Count > 0 Then
                    WritePropertiesInfo(ListBox1.Items(i), propertiesToAdd)
                    ' i is zero-based, so the first file shows as 1. DoEvents then repaints the
                    ' label mid-loop. The removal branch updates no label.
                    lblStep.Text = "修改第 " & i + 1 & " 个文件"
                    Application.DoEvents()
                End If
            End If
NEXT_LOOP:
        Next i
        lblStep.Text = ""
        TabControl1.Enabled = True
        ' When gIsReg is False, the button stays disabled until a checkbox or tab change runs the
        ' enabling handler again.
        If gIsReg Then BtnApply.Enabled = True
        MsgBox("属性设置完成！", vbInformation, Me.Text)
    End Sub

    Private Sub BtnRemoveFile_Click(sender As Object, e As EventArgs) Handles BtnRemoveFile.Click
        If ListBox1.SelectedIndex >= 0 Then
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub

    Private Sub BtnRemoveAllFiles_Click(sender As Object, e As EventArgs) Handles BtnRemoveAllFiles.Click
        ListBox1.Items.Clear()
    End Sub

    Private Sub lnkClearProperties_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkClearProperties.LinkClicked
        MsgBox("勾选要删除的属性，并清空输入框，然后应用修改，即可实现属性删除。", vbInformation, "批量图片属性元数据修改工具")
    End Sub

    Private Sub BtnAddFile_Click(sender As Object, e As EventArgs) Handles BtnAddFile.Click
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = "图片文件(*.jpg;*.jpeg;*.tif)|*.jpg;*.jpeg;*.tif"
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            For i = 0 To openFileDialog1.FileNames.Length - 1
                ' Duplicates are skipped silently. The limit is checked after each add. For
                ' example, an unregistered user picking three files into an empty list adds the
                ' first (count 1), adds the second (count 2 > 1), then sees the message and the
                ' handler exits, leaving two files.
                If Not ListBox1.Items.Contains(openFileDialog1.FileNames(i)) Then
                    ListBox1.Items.Add(openFileDialog1.FileNames(i))
                    If Not gIsReg Then
                        If ListBox1.Items.Count > 1 Then
                            MsgBox("未激活版本每次只能处理不超过2个文件！", vbInformation, "批量图片属性元数据修改工具")
                            FrmReg.ShowDialog()
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub BtnAddFolderFiles_Click(sender As Object, e As EventArgs) Handles BtnAddFolderFiles.Click
        If FrmFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim imageFiles() As String
            If bAddSubFolder = True Then
                ' Files are filtered by extension only; their contents are checked later in
                ' BtnApply_Click.
                imageFiles = Directory.GetFiles(strFolder, "*.*", SearchOption.AllDirectories).Where(AddressOf IsImageFile).ToArray()
            Else
                imageFiles = Directory.GetFiles(strFolder, "*.*", SearchOption.TopDirectoryOnly).Where(AddressOf IsImageFile).ToArray()
            End If
            For i = 0 To imageFiles.Length - 1
                ' Here the limit is checked before each add. Scanning three images into an empty
                ' list adds at counts 0 and 1, then stops at count 2, so the list again ends with
                ' two files.
                If Not gIsReg Then
                    If ListBox1.Items.Count > 1 Then
                        MsgBox("未激活版本每次只能处理不超过2个文件！", vbInformation, "批量图片属性元数据修改工具")
                        FrmReg.ShowDialog()
                        Exit Sub
                    End If
                End If
                If Not ListBox1.Items.Contains(imageFiles(i)) Then
                    ListBox1.Items.Add(imageFiles(i))
                End If
            Next
            ' Reset only after an OK result; a cancelled dialog leaves strFolder as it was.
            strFolder = ""
        End If
    End Sub

    Private Function IsImageFile(filePath As String) As Boolean
        ' Lower-casing makes the test case-insensitive. Only these three extensions pass, so a
        ' name ending in ".tiff" does not.
        Dim fileExtension As String = System.IO.Path.GetExtension(filePath).ToLower()
        Return fileExtension = ".jpg" OrElse fileExtension = ".jpeg" OrElse fileExtension = ".tif"
    End Function


    Private Sub txtCopyRight_TextChanged(sender As Object, e As EventArgs) Handles txtCopyRight.TextChanged
        ' Typing any text ticks the matching box, but clearing the text never unticks it. The
        ' other textboxes follow the same pattern.
        If Not ChkCopyRight.Checked Then
            If Not txtCopyRight.Text.Equals("") Then ChkCopyRight.Checked = True
        End If
    End Sub

    Private Sub txtAuthor_TextChanged(sender As Object, e As EventArgs) Handles txtAuthor.TextChanged
        If Not ChkAuthor.Checked Then
            If Not txtAuthor.Text.Equals("") Then ChkAuthor.Checked = True
        End If
    End Sub

    Private Sub txtBZ_TextChanged(sender As Object, e As EventArgs) Handles txtBZ.TextChanged
        If Not ChkBZ.Checked Then
            If Not txtBZ.Text.Equals("") Then ChkBZ.Checked = True
        End If
    End Sub

    Private Sub SaveSettings()
        Dim settings As New FormSettings()
        settings.CheckboxStates = New List(Of CheckboxState)()
        settings.TextboxValues = New List(Of TextboxState)()
        ' Save checkbox states
        For Each ctrl As Control In TabPage1.Controls
            ' Only direct children of TabPage1 are walked here, while LoadSettingsFromXml also
            ' searches nested controls. A control placed inside a container on the tab is
            ' therefore not saved.
            If TypeOf ctrl Is CheckBox Then
                Dim checkBoxCtrl As CheckBox = DirectCast(ctrl, CheckBox)
                settings.CheckboxStates.Add(New CheckboxState(checkBoxCtrl.Name, checkBoxCtrl.Checked))
            ElseIf TypeOf ctrl Is TextBox Then
                Dim textBoxCtrl As TextBox = DirectCast(ctrl, TextBox)
                settings.TextboxValues.Add(New TextboxState(textBoxCtrl.Name, textBoxCtrl.Text))
            End If
        Next
        ' Save settings to XML file
        Dim settingsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\BatchMetaSettings.xml"
        ' StreamWriter overwrites any existing file, so each close replaces the whole saved set.
        Using writer As New StreamWriter(settingsPath)
            Dim serializer As New XmlSerializer(GetType(FormSettings))
            serializer.Serialize(writer, settings)
        End Using
    End Sub

    Private Sub LoadSettingsFromXml()
        Dim settingsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\BatchMetaSettings.xml"
        ' When no file exists, the designer defaults stay.
        If File.Exists(settingsPath) Then
            Try
                Using reader As New StreamReader(settingsPath)
                    Dim serializer As New XmlSerializer(GetType(FormSettings))
                    Dim settings As FormSettings = DirectCast(serializer.Deserialize(reader), FormSettings)
                    ' Restore textbox values first. Their TextChanged handlers tick the boxes, and the saved
                    ' checkbox states below then set each box back.
                    For Each tbState In settings.TextboxValues
                        ' FirstOrDefault yields Nothing when no control has the saved name, and
                        ' TypeOf Nothing is False, so entries for renamed or removed controls are
                        ' skipped.
                        Dim ctrl As Control = TabPage1.Controls.Find(tbState.ControlName, True).FirstOrDefault()
                        If TypeOf ctrl Is TextBox Then
                            DirectCast(ctrl, TextBox).Text = tbState.TextValue
                        End If
                    Next
                    ' Restore checkbox states
                    For Each cbState In settings.CheckboxStates
                        Dim ctrl As Control = TabPage1.Controls.Find(cbState.ControlName, True).FirstOrDefault()
                        If TypeOf ctrl Is CheckBox Then
                            DirectCast(ctrl, CheckBox).Checked = cbState.IsChecked
                        End If
                    Next
                End Using
            Catch ex As Exception
                ' Any read or deserialization failure is reported here, and values restored before
                ' the failure stay applied.
                MessageBox.Show("加载设置失败: " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are written only when this event is raised, so a process that ends without
        ' closing the form saves nothing.
        SaveSettings()
    End Sub

    Private Sub txtSoftwareTag_TextChanged(sender As Object, e As EventArgs) Handles txtSoftwareTag.TextChanged
        If Not chkSoftwareTag.Checked Then
            If Not txtSoftwareTag.Text.Equals("") Then chkSoftwareTag.Checked = True
        End If
    End Sub

    Private Sub txtSubject_TextChanged(sender As Object, e As EventArgs) Handles txtSubject.TextChanged
        If Not ChkSubject.Checked Then
            If Not txtSubject.Text.Equals("") Then ChkSubject.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Like the other textboxes, non-empty caption text ticks ChkCaption, which in turn re-runs the
    ''' Apply-button check through its CheckedChanged wiring.
    ''' </summary>
    Private Sub txtCaption_TextChanged(sender As Object, e As EventArgs) Handles txtCaption.TextChanged
        If Not ChkCaption.Checked Then
            If Not txtCaption.Text.Equals("") Then ChkCaption.Checked = True
        End If
    End Sub
End Class
