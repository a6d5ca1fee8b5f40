<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives frmMain as a user does: one test a job, then the rules that the jobs rest on.
Public Class FrmMainTests

    <Fact>
    Public Sub StartShowsTopAsRootAndChosenCategory()
        Using form As New frmMain
            form.Show()
            Assert.Equal("トップ", form.treCategory.Nodes(0).Text)
            Assert.Equal("トップ", form.txtSelectCategory.Text)
        End Using
    End Sub

End Class
