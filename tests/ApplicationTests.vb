Imports System.Windows.Forms
Imports Xunit

Public Class ApplicationTests

    <Fact>
    Public Sub RunSavesSettingsOnceOnShutdown()
        Dim saves = 0
        ' Counts each SettingsSaving event during Run; the assertion requires exactly one.
        AddHandler Global.My.Settings.SettingsSaving, Sub(s, e) saves += 1
        Dim closeMainForm As EventHandler = Sub(s, e)
                                                If Global.My.Application.OpenForms.Count > 0 Then Global.My.Application.OpenForms(0).Close()
                                            End Sub
        ' Idle fires once the message loop is waiting, so closing the first open form there ends
        ' Run unattended.
        AddHandler Application.Idle, closeMainForm
        Try
            Global.My.Application.Run(New String() {})
        Finally
            ' Removed even if Run throws.
            RemoveHandler Application.Idle, closeMainForm
        End Try
        Assert.Equal(1, saves)
    End Sub
End Class
