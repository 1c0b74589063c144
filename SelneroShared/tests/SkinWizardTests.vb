''' <summary>
''' Exercises ApplicationSkin persistence and Wizard navigation, using temporary files and a test
''' step whose performStep result the test sets. Items survive a save and reload, can be found by
''' name, and get the loaded file's folder as SkinDirectory; an unknown name gives Nothing, and
''' addSkinItem with a name already present throws an ArgumentException kind. Items.Add skips that
''' check, so a repeated name is only rejected when the file is loaded. Saving five items and then
''' one to the same file must load one, so a save replaces the whole file. The wizard has no current
''' step before nextStep; nextStep advances only when the current step passes, returns Nothing past
''' the last, and previousStep returns Nothing before the first.
''' </summary>
Public Class SkinWizardTests
    Private Shared Function SkinFile() As FileInfo
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return New FileInfo(Path.Combine(folder, "skin.xml"))
    End Function

    <Fact>
    Public Sub SkinFileSavesLoadsAndFindsItemsByName()
        Dim file As FileInfo = SkinFile()
        Dim skin As New ApplicationSkin()
        skin.addSkinItem(New SkinItem With {.ItemName = "background"})
        skin.addSkinItem(New SkinItem With {.ItemName = "logo"})
        skin.saveSkinDefinition(file)

        Dim loaded As ApplicationSkin = ApplicationSkin.loadSkinDefinition(file)
        Assert.Equal(2, loaded.Items.Count)
        Assert.Equal("logo", loaded("logo").ItemName)
        Assert.Equal(file.DirectoryName, loaded("logo").SkinDirectory)
        Assert.Null(loaded("missing"))

        loaded.addSkinItem(New SkinItem With {.ItemName = "icon"})
        Assert.Same(loaded.Items(2), loaded("icon"))
        Assert.ThrowsAny(Of ArgumentException)(Sub() loaded.addSkinItem(New SkinItem With {.ItemName = "icon"}))
    End Sub

    <Fact>
    Public Sub SkinFileWithRepeatedNameFailsToLoad()
        Dim file As FileInfo = SkinFile()
        Dim skin As New ApplicationSkin()
        skin.Items.Add(New SkinItem With {.ItemName = "logo"})
        skin.Items.Add(New SkinItem With {.ItemName = "logo"})
        skin.saveSkinDefinition(file)
        Assert.ThrowsAny(Of ArgumentException)(Function() ApplicationSkin.loadSkinDefinition(file))
    End Sub

    <Fact>
    Public Sub ShorterSkinOverwritesTheWholeFile()
        Dim file As FileInfo = SkinFile()
        Dim skin As New ApplicationSkin()
        For i As Integer = 1 To 5
            skin.addSkinItem(New SkinItem With {.ItemName = "item" & i})
        Next
        skin.saveSkinDefinition(file)
        Dim shorter As New ApplicationSkin()
        shorter.addSkinItem(New SkinItem With {.ItemName = "only"})
        shorter.saveSkinDefinition(file)
        Assert.Equal(1, ApplicationSkin.loadSkinDefinition(file).Items.Count)
    End Sub

    Private Class CheckStep
        Inherits WizardStep
        Public Passes As Boolean
        Public Overrides Function performStep() As Boolean
            Return Passes
        End Function
    End Class

    <Fact>
    Public Sub WizardStepsForwardAndBack()
        Dim first As New CheckStep With {.Passes = True}
        Dim second As New CheckStep With {.Passes = False}
        Dim wiz As New Wizard()
        wiz.Steps.Add(first)
        wiz.Steps.Add(second)

        Assert.Null(wiz.getCurrentStep())
        Assert.Same(first, wiz.nextStep())
        Assert.Same(second, wiz.nextStep())
        Assert.Same(second, wiz.nextStep())
        Assert.Same(second, wiz.getCurrentStep())
        second.Passes = True
        Assert.Null(wiz.nextStep())
        Assert.Same(second, wiz.getCurrentStep())
        Assert.Same(first, wiz.previousStep())
        Assert.Null(wiz.previousStep())
    End Sub
End Class
