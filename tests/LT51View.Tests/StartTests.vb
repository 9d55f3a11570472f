<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    <Fact>
    Public Sub StartOpensTheMainWindowWithItsTabsMenusAndNameTables()
        Dim w = MainWindow()
        OnUI(Sub()
                 Assert.True(w.Visible)
                 ' Array equality also checks the order of the tabs.
                 Assert.Equal({"Upload", "Download", "Configuration", "Factory"}, w.TabCtlOpts.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray())
                 ' Replace strips the & mnemonic markers, so "&File" compares as "File".
                 Assert.Equal({"File", "Help"}, w.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(t) t.Text.Replace("&", "")).ToArray())
                 ' The load filled the config name tables that the command language looks up.
                 Assert.Equal("HOOK", LT51View.Defs.ConfigString(16))
             End Sub)
    End Sub
End Class
