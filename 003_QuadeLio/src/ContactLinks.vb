' Buttons open configurable web, Twitter, Google+ and email links by passing the link string to
' Process.Start through the shared Exec helper. The email button does not launch anything
' directly. It opens ContextMenuStrip1, and that menu's items launch the email or Twitter link.
' minimumAlpha sets one AlphaMin value on all four buttons.
Imports System.Windows.Forms

Public Class ContactLinks
    Public Property twitterLink As String = "https://twitter.com/#!/examplevendor"
    Public Property wwwLink As String = "http://www.vendor.example"
    Public Property emailLink As String = "mailto:support@vendor.example"
    Public Property googlePlusLink As String = "https://plus.google.com/u/0/000000000000000000000/posts"
    ''' <summary>
    ''' The getter reads only btnWWW, while the setter writes all four buttons. CByte throws
    ''' OverflowException for values outside 0–255.
    ''' </summary>
    Public Property minimumAlpha As Integer
        Get
            Return Me.btnWWW.AlphaMin
        End Get
        Set(value As Integer)
            Me.btnWWW.AlphaMin = CByte(value)
            Me.btnEmail.AlphaMin = CByte(value)
            Me.btnGooglePlus.AlphaMin = CByte(value)
            Me.btnTwitter.AlphaMin = CByte(value)
        End Set
    End Property

    ''' <summary>
    ''' This runs only from the constructor, so the tooltip shows wwwLink's value at that moment.
    ''' </summary>
    Private Sub setTooltips()
        Me.btnWWW.AlphaToolTip = wwwLink
    End Sub

    Public Sub New()
        InitializeComponent()
        setTooltips()
    End Sub
    ''' <summary>
    ''' Any launch failure is caught and written to the console rather than raised to the caller.
    ''' </summary>
    Private Sub Exec(ByVal what As String)
        Try
            Using prc As New Process
                prc.StartInfo.FileName = what
                prc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                prc.Start()
            End Using

        Catch ex As Exception
            Console.WriteLine("Exec failed: " & ex.Message)
        End Try
    End Sub

    Private Sub btnWWW_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnWWW.ButtonClick
        Exec(wwwLink)
    End Sub

    Private Sub btnTwitter_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnTwitter.ButtonClick
        Exec(twitterLink)
    End Sub

    Private Sub btnGooglePlus_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnGooglePlus.ButtonClick
        Exec(googlePlusLink)
    End Sub

    Private Sub btnEmail_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnEmail.ButtonClick
        ' A click and a long press open the same menu, differing only in the third argument.
        Me.btnEmail.ShowContextMenu(Me.ContextMenuStrip1, Nothing, True)
    End Sub

    Private Sub btnEmail_ButtonLongPress(sender As Object) Handles btnEmail.ButtonLongPress
        Me.btnEmail.ShowContextMenu(Me.ContextMenuStrip1, Nothing, False)
    End Sub

    ''' <summary>
    ''' This menu item is the only path that launches emailLink.
    ''' </summary>
    Private Sub EmailToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles EmailToolStripMenuItem2.Click
        Exec(emailLink)
    End Sub

    Private Sub TwitterToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles TwitterToolStripMenuItem2.Click
        Exec(twitterLink)
    End Sub
End Class
