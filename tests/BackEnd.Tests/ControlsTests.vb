Imports System.Reflection
Imports System.Windows.Forms
Imports UCRepositoryWrapper

''' <summary>
''' The library controls the program hosts on its Config tab and in the repository window.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Searches the whole control tree and takes the first match. A missing name throws on the
    ''' index.
    ''' </summary>
    Private Function Find(Of T As Control)(parent As Control, sName As String) As T
        Return CType(parent.Controls.Find(sName, True)(0), T)
    End Function

    <Fact>
    Public Sub DLSQLAuthDialog_EditsReachConnectionSettings_AndSettingsShowInTheUI()
        Dim dlg As New DLSQLAuthDialog
        ' Index 1 of each combo maps to MySQL and to SQL authentication, as the asserts below
        ' show.
        Find(Of ComboBox)(dlg, "cboServerType").SelectedIndex = 1
        Find(Of ComboBox)(dlg, "cboServerName").Text = "db.local"
        Find(Of NumericUpDown)(dlg, "numPort").Value = 3307
        Find(Of ComboBox)(dlg, "cboAuthentication").SelectedIndex = 1
        Find(Of TextBox)(dlg, "txtUsername").Text = "reader"

        ' The UI edits must already be reflected in ConnectionSettings without any explicit apply
        ' step.
        With dlg.ConnectionSettings
            Assert.Equal(SQLLibConnectionSettings.Server_Type_Enum.Server_Type_MySQL, .Server_Type)
            Assert.Equal("db.local", .Server_Address)
            Assert.Equal(3307, .Server_Port)
            Assert.Equal(SQLLibConnectionSettings.Authentication_Type_Enum.SQL_Authentication, .Authentication_Type)
            Assert.Equal("reader", .Username)

            .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Server_Type_PostgreSQL
            .Server_Address = "pg.local"
            .Server_Port = 5433
            .Database = "logs"
        End With
        ' Settings assigned in code reach the controls only after ApplySettingsToUI.
        dlg.ApplySettingsToUI()

        Assert.Equal(2, Find(Of ComboBox)(dlg, "cboServerType").SelectedIndex)
        Assert.Equal("pg.local", Find(Of ComboBox)(dlg, "cboServerName").Text)
        Assert.Equal(5433D, Find(Of NumericUpDown)(dlg, "numPort").Value)
        Assert.Equal("logs", Find(Of ComboBox)(dlg, "cboDatabase").Text)
    End Sub

    <Fact>
    Public Sub DLIntellisenseBox_EnterWithTheBoxHidden_KeepsTheTypedText()
        Using f As New Form
            Dim tb As New TextBox
            ' TextBoxHost ties the box to the text box whose keys it handles.
            Dim box As New DLIntellisenseBox With {.TextBoxHost = tb}
            f.Controls.Add(tb)
            f.Controls.Add(box)
            f.Show()
            box.PopulateValuesBySimpleList(New List(Of String) From {"Banana", "Apple"})
            ' This leaves a selected value behind while the list is hidden. Enter must not copy it
            ' over what was typed.
            box.lastSelectedValue = "Banana" ' as hovering an item left it

            tb.Text = "zzz"
            Assert.False(box.Visible)
            ' The key handler is private, so Enter is delivered by calling it directly.
            ProgramHost.CallPrivate(box, "__textBoxHost_KeyDown", tb, New KeyEventArgs(Keys.Enter))

            Assert.Equal("zzz", tb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DLThreading_LVAddRemoveItem_AddsAnItem_AndIgnoresNothing()
        Using f As New Form
            Dim lv As New ListView With {.View = View.Details, .Dock = DockStyle.Fill}
            lv.Columns.Add("Message", 200)
            f.Controls.Add(lv)
            f.Show()
            ' boundListView is the list the helper adds items to.
            Dim dlt As New UCRepositoryWrapper.GalteZa.DLThreading With {.boundListView = lv}
            dlt.LVAddRemoveItem(New ListViewItem("one"), True)
            ' Passing Nothing must be skipped, so the list keeps its single item.
            dlt.LVAddRemoveItem(Nothing, True)
            Assert.Equal(1, lv.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DLAlphaButton_APressAndRelease_RaisesButtonClickOnce()
        Dim btn As New DLAlphaButton With {.Size = New Drawing.Size(80, 24)}
        Dim iClicks As Integer = 0
        AddHandler btn.ButtonClick, Sub(sender, e) iClicks += 1
        ' A left-button point at (10,10), inside the 80 by 24 button.
        Dim eInside As New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)

        ' OnMouseDown and OnMouseUp are protected, so reflection invokes them. Using the same
        ' inside point for both makes one complete press and release.
        GetType(DLAlphaButton).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(btn, {eInside})
        GetType(DLAlphaButton).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(btn, {eInside})

        Assert.Equal(1, iClicks)
    End Sub

End Class
