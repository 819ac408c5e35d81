Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports CalBase
Imports Xunit

Public Class UITests
    <Fact>
    Public Sub MessageTextsAreFilledInOrder()
        ' Text 1104 has two placeholders, filled in the order given: the number 502, then a
        ' carriage return and the text for Err_NoItemFound.
        Assert.Equal("Own error 502 occurred." & vbCr & "No item was found.",
                     Tools.GetMessageText(1104, 502, vbCr & Tools.GetMessageText(Tools.Err_NoItemFound)))
        ' An unknown text number gives the marker "<text missing>".
        Assert.Equal("<text missing>", Tools.GetMessageText(4711, "x"))
    End Sub

    <Fact>
    Public Sub ErrorBoxShowsOwnErrorText()
        Dim strShown As String = Nothing
        ' A Windows Forms timer ticks on the message loop that the modal message box runs, so it
        ' can reach the box while showErr is blocked.
        Dim objTimer As New Timer With {.Interval = 200}
        ' Closes the message box from its own loop; Mono's box keeps its text in msgbox_text.
        AddHandler objTimer.Tick, Sub()
                                      For Each objForm As Form In Application.OpenForms
                                          strShown = CStr(objForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(objForm))
                                          objForm.Close()
                                          ' The timer is stopped at once so that only one box is
                                          ' read and closed.
                                          objTimer.Stop()
                                          Exit For
                                      Next
                                  End Sub
        objTimer.Start()
        Try
            ' showErr works from the current Err state, so it must be called inside the Catch,
            ' while the raised error is still set.
            Err.Raise(Tools.Err_NoItemFound)
        Catch
            Tools.showErr()
        End Try
        ' The box must show the same text as the one composed by hand in
        ' MessageTextsAreFilledInOrder.
        Assert.Equal("Own error 502 occurred." & vbCr & "No item was found.", strShown)
    End Sub

    <Fact>
    Public Sub ComboBoxItemsAreReadAndSet()
        Dim objCombo As New ComboBox()
        UITools.InitComboBox(objCombo)
        ' A ListBoxItem carries display text and a number; a plain string carries only text.
        objCombo.Items.Add(New UITools.ListBoxItem("Berlin", 7))
        objCombo.Items.Add("plain")
        Assert.Equal("Berlin", UITools.GetItemString(objCombo, 0))
        Assert.Equal("plain", UITools.GetItemString(objCombo, 1))
        Assert.Equal(7, UITools.GetItemData(objCombo, 0))
        ' A plain string item has no data and reads as 0.
        Assert.Equal(0, UITools.GetItemData(objCombo, 1))
        ' SetItemData takes the number as a string and stores 42 in the ListBoxItem.
        UITools.SetItemData(objCombo, 0, "42")
        ' Setting data on a plain string does nothing; the item stays the same string.
        UITools.SetItemData(objCombo, 1, "5")
        Assert.Equal(42, UITools.GetItemData(objCombo, 0))
        Assert.Equal("plain", objCombo.Items(1))
    End Sub

    <Fact>
    Public Sub ControlTextIsRead()
        Assert.Equal("Start", Tools.GetTextFromControl(New Label With {.Text = "Start"}))
        ' A menu item is not a Control, yet its Text is still read.
        Assert.Equal("File", Tools.GetTextFromControl(New ToolStripMenuItem("File")))
        ' An object with no text gives "" instead of an error.
        Assert.Equal("", Tools.GetTextFromControl(New Object()))
    End Sub
End Class
