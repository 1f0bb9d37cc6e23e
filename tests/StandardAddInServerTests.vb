''' <summary>
''' Loads the add-in into a stub application as the example program does, then saves documents made
''' from files in a new temporary folder. Each file holds its own name, so a PDF copied from it is
''' checked by its content; xUnit makes a new instance, folder and application per test.
''' </summary>
Public Class StandardAddInServerTests
    Private ReadOnly m_inventorApplication As New Inventor.Application
    Private ReadOnly m_folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName

    Public Sub New()
        Example.Program.LoadAddIn(m_inventorApplication)
    End Sub

    ' Saves a document made from a new file and returns how many message boxes it closed.
    Private Function Save(ByVal fileName As String) As Integer
        Dim document As New Inventor._Document(m_inventorApplication, IO.Path.Combine(m_folder, fileName))
        IO.File.WriteAllText(document.FullFileName, fileName)
        Dim boxes As Integer
        ' A Windows Forms timer ticks only while messages are pumped, as a modal form does, so
        ' forms opened during Save are closed and counted.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           box.Close()
                                           boxes += 1
                                       Next
                                   End Sub
            timer.Start()
            document.Save()
        End Using
        Return boxes
    End Function

    <Fact>
    Public Sub SavingADrawingWritesItsPdfBesideIt()
        Assert.Equal(3, Save("A1.idw"))
        Assert.Equal("A1.idw", IO.File.ReadAllText(IO.Path.Combine(m_folder, "A1.pdf")))
        Assert.False(m_inventorApplication.SilentOperation)
    End Sub

    <Fact>
    Public Sub ALockedPdfLeavesSilentOperationAsItWas()
        ' This overload opens the file with FileShare None, so the add-in's write fails with an
        ' IOException, and that failure must not leave SilentOperation set.
        Using IO.File.Create(IO.Path.Combine(m_folder, "A1.pdf"), 1, IO.FileOptions.None)
            Assert.ThrowsAny(Of IO.IOException)(Function() Save("A1.idw"))
        End Using
        Assert.False(m_inventorApplication.SilentOperation)
    End Sub

    <Fact>
    Public Sub SavingAPartWritesNoPdf()
        Assert.Equal(3, Save("P1.ipt"))
        Assert.False(IO.File.Exists(IO.Path.Combine(m_folder, "P1.pdf")))
    End Sub
End Class
