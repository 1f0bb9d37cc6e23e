' Plays Inventor's part and no more: loads the add-in through the .addin manifest beside its dll,
' then makes a document from each file named on the command line and saves it.
Public Module Program
    Sub LoadAddIn(ByVal inventorApplication As Inventor.Application)
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim manifest As XElement = XElement.Load(IO.Directory.GetFiles(folder, "*.addin")(0))
        Dim classId As New Guid(manifest.Element("ClassId").Value)
        Dim addInAssembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(folder, manifest.Element("Assembly").Value))
        Dim addIn As Inventor.ApplicationAddInServer = Activator.CreateInstance(addInAssembly.GetTypes().First(Function(t) t.GUID = classId))
        addIn.Activate(New Inventor.ApplicationAddInSite With {.Application = inventorApplication}, True)
    End Sub

    Sub Main(ByVal args As String())
        Dim inventorApplication As New Inventor.Application
        LoadAddIn(inventorApplication)
        For Each fileName In args
            Dim document As New Inventor._Document(inventorApplication, IO.Path.GetFullPath(fileName))
            document.Save()
            Console.WriteLine("Saved " & document.FullFileName)
        Next
    End Sub
End Module
