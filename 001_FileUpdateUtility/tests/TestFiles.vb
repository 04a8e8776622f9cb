Imports System.IO

''' <summary>
''' Folders and XML files that the tests write under the temp folder.
''' </summary>
Friend Module TestFiles
    ' The program reads hud.xml from its base folder, which the test runner names without the
    ' trailing separator that the program's own start gives it.
    Sub New()
        SCRUBBER_FILE = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "hud.xml")
    End Sub

    Function NewFolder(ParamArray subFolders As String()) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), Path.Combine(subFolders))
        Return Directory.CreateDirectory(folder).FullName
    End Function

    Function WriteFile(folder As String, name As String, xml As String) As String
        File.WriteAllText(Path.Combine(folder, name), xml)
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>Writes a data file and makes it the file that the steps work on.</summary>
    Sub UseDataFile(xml As String)
        NEWSDV_FILE = WriteFile(NewFolder(), "data.xml", xml)
    End Sub

    Function Load(file As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(file)
        Return doc
    End Function

    Function Attr(doc As XmlDocument, path As String, name As String) As String
        Return doc.SelectSingleNode(path).Attributes.GetNamedItem(name).Value
    End Function

    ''' <summary>A line of the 800, 900 or 1100 sections with every attribute the steps read.</summary>
    Function Line(number As Integer, Optional description As String = "", Optional payee As String = "", Optional buyer As String = "") As String
        Return String.Format("<line{0} description=""{1}"" payee=""{2}"" buyer-amount=""{3}"" seller-amount="""" poc-amount="""" POCBy="""" GFE="""" rollup="""" />", number, description, payee, buyer)
    End Function
End Module
