''' <summary>
''' Checks two behaviours of the main window on the UI thread. The settings test sets four text
''' boxes, saves them through the menu, blanks them, reloads My.Settings and calls LoadSettings to
''' show the values come back from the stored settings. Its Finally block then restores and saves
''' the earlier values, using MessageOf to close any message box, so later tests start with the same
''' settings. The date tests select the second tab, type into txtDate, move focus to txtStartDoc and
''' pump messages with DoEvents so the leave handling runs: "010524" and "01052024" both become
''' 01/05/2024, "99" is cleared and "t" becomes today.
''' </summary>
Public Class StartTests

    <Fact>
    Sub SavedSettingsComeBackFromTheSettingsFile()
        OnUi(Sub()
                 Dim form = MainForm()
                 Dim saved = {form.txtSrcFiles.Text, form.txtDataFile.Text, form.txtSrcImages.Text, form.txtSharedServer.Text}
                 Try
                     form.txtSrcFiles.Text = "/data/export"
                     form.txtDataFile.Text = "images.txt"
                     form.txtSrcImages.Text = "/data/images"
                     form.txtSharedServer.Text = "shared"
                     Assert.Equal("Settings Saved|Server settings were successfully saved", MessageOf(Sub() form.SaveServerSettingsToolStripMenuItem1.PerformClick()))
                     form.txtSrcFiles.Text = "" : form.txtDataFile.Text = "" : form.txtSrcImages.Text = "" : form.txtSharedServer.Text = ""
                     Global.BraneRa.My.MySettings.Default.Reload()
                     form.LoadSettings()
                     Assert.Equal({"/data/export", "images.txt", "/data/images", "shared"}, {form.txtSrcFiles.Text, form.txtDataFile.Text, form.txtSrcImages.Text, form.txtSharedServer.Text})
                 Finally
                     form.txtSrcFiles.Text = saved(0) : form.txtDataFile.Text = saved(1) : form.txtSrcImages.Text = saved(2) : form.txtSharedServer.Text = saved(3)
                     MessageOf(Sub() form.SaveSettings())
                 End Try
             End Sub)
    End Sub

    <Theory>
    <InlineData("010524", "01/05/2024")>
    <InlineData("01052024", "01/05/2024")>
    <InlineData("99", "")>
    Sub LeavingTheDateBoxFormatsWhatWasTyped(typed As String, shown As String)
        OnUi(Sub()
                 Dim form = MainForm()
                 form.TabControl1.SelectedTab = form.TabPage2
                 form.txtDate.Focus()
                 form.txtDate.Text = typed
                 form.txtStartDoc.Focus()
                 Application.DoEvents()
                 Assert.Equal(shown, form.txtDate.Text)
             End Sub)
    End Sub

    <Fact>
    Sub TodayInTheDateBoxBecomesTodaysDate()
        OnUi(Sub()
                 Dim form = MainForm()
                 form.TabControl1.SelectedTab = form.TabPage2
                 form.txtDate.Focus()
                 form.txtDate.Text = "t"
                 form.txtStartDoc.Focus()
                 Application.DoEvents()
                 Assert.Equal(Today.ToString("MM/dd/yyyy"), form.txtDate.Text)
             End Sub)
    End Sub
End Class
