Imports System.Reflection

Public Class SampleTests
    <Fact>
    Public Sub StartOpensSample01AndItsMenuButtonShowsTheMenu()
        Dim app As New Sample.My.MyApplication
        ' OnCreateMainForm is not public, so reflection calls it on a fresh MyApplication, and the
        ' next line checks that it picked the default sample01 instance as main form.
        GetType(Sample.My.MyApplication).GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Assert.Same(Forms.sample01, app.ApplicationContext.MainForm)
        Forms.sample01.Show()
        Forms.sample01.Button1.PerformClick()
        Assert.True(Forms.sample02.Visible)
        ' The menu button must both show sample02 and hide sample01; closing sample02 then has to
        ' bring sample01 back.
        Assert.False(Forms.sample01.Visible)
        Forms.sample02.Close()
        Assert.True(Forms.sample01.Visible)
    End Sub

    <Fact>
    Public Sub EveryMenuRowOpensItsSampleAndClosingItBringsTheMenuBack()
        ' SampleForm maps each row to a form property: 9 gives "sample09", 10 gives "Sample10".
        For n As Integer = 1 To 16
            DoubleClickMenuRow(n)
            Dim f As Form = SampleForm(n)
            ' Row 2 is the menu form itself, so it only has to stay visible.
            If n = 2 Then
                Assert.True(Forms.sample02.Visible)
                Continue For
            End If
            Assert.True(f.Visible, f.Name)
            Assert.False(Forms.sample02.Visible, f.Name)
            ' Load sets the size, the title and the link; Mono's font scaling may widen the form afterwards.
            Assert.Equal(684, f.Height)
            Assert.Equal(f.Name & " - RaltaLia コントロール", f.Text)
            Assert.Equal(Sample.SampleCommon.LinkAddress, f.Controls("LinkLabel1").Text)
            ' Row 1's form, sample01, is hidden rather than closed, and the menu is reshown by
            ' hand for the next row.
            If n = 1 Then f.Hide() : Forms.sample02.Show() : Continue For
            f.Close()
            Assert.True(Forms.sample02.Visible, f.Name)
        Next
    End Sub
End Class
