Imports System.IO

''' <summary>
''' Process with the 5.1.9 group chosen: the whole conversion through the window, then the rules
''' of the steps it runs.
''' </summary>
Public Class ConversionTests

    ' A 5.1.9 file: documents and a line at the root, values the template carries over, and
    ' nodes it does not have.
    Private Const Old519 As String =
        "<hud><Z sales-amount=""$250,000.00"" loan-amount=""200,000.00"" />" &
        "<documents><fields mortgagors_of_record=""John Doe"" Mortgagors-of-record-Payoff-One=""""><requirements>Pay the taxes</requirements></fields></documents>" &
        "<H settlement-agent=""Acme Title"" /><L><line1101 PrintDetail=""Yes"" /><line1102 payee=""Closer LLC"" /></L>" &
        "<line808 description=""Appraisal"" buyer-amount=""150"" poc-amount=""50"" POCBy=""Buyer POC"" /><line5 /><filenum>F-1</filenum></hud>"

    <Fact>
    Public Sub ProcessConvertsTheFolderKeepsBackupsAndSetsAsideBadFiles()
        Dim files As String = NewFolder("Files")
        ' Directory.CreateDirectory returns the folder it made, so its FullName is the place to
        ' write into. The truncated file below goes into this same Active folder without creating
        ' it again.
        WriteFile(Directory.CreateDirectory(Path.Combine(files, "Active")).FullName, "good.xml", Old519)
        WriteFile(Path.Combine(files, "Active"), "bad.xml", "<hud><Z")
        WriteFile(Directory.CreateDirectory(Path.Combine(files, "Archived")).FullName, "old.xml", Old519)
        Directory.CreateDirectory(Path.Combine(files, "Deleted"))
        ' The format joins the abbreviated weekday, abbreviated month, unpadded day and four-digit
        ' year with no separators. The BadActive and BackupActive folder names are expected to end
        ' in exactly this text.
        Dim sDate As String = Today.ToString("dddMMMdyyyy")
        ' The same bad file, set aside by an earlier run today.
        WriteFile(Directory.CreateDirectory(Path.Combine(files, "BadActive" & sDate)).FullName, "bad.xml", "<hud")

        ' CancelDialogs cancels every window other than frmMain every 200 ms, so a folder browser
        ' opened during the run cannot hold up PerformClick. The Using disposes both the form and
        ' that timer.
        Using form As New frmMain(), closer As Timer = CancelDialogs()
            form.Show()
            ' Typing into txt519 selects the 5.1.9 group. DoEvents runs the queued events so the
            ' 5.1.10 group is already disabled when it is checked.
            form.txt519.Text = files
            Application.DoEvents()
            Assert.False(form.grpbox5110.Enabled)
            ' PerformClick raises Click synchronously, so the labels read next already hold the
            ' finished run's counts.
            form.cmdProcess.PerformClick()

            ' Only good.xml counts for Active; the truncated bad.xml is not counted as processed.
            Assert.Equal("Number of Active files Processed: 1", form.lblActive.Text)
            Assert.Equal("Number of Archived files Processed: 1", form.lblArchive.Text)
        End Using

        Dim converted As XmlDocument = Load(Path.Combine(files, "Active", "good.xml"))
        Assert.Equal("Acme Title", Attr(converted, "//hud/H", "settlement-agent"))
        Assert.Equal("Appraisal", Attr(converted, "//hud/L/line808", "description"))
        ' Old519 keeps line808 at the root with buyer-amount 150 and poc-amount 50. The converted
        ' file carries 150 + 50 = 200 as GFE808's amountHUD, and the line itself ends up under L.
        Assert.Equal("200", Attr(converted, "//hud/O/GFE808", "amountHUD"))
        ' Z's sales-amount "$250,000.00" comes out as 250000, without the dollar sign, separators
        ' or cents.
        Assert.Equal("250000", Attr(converted, "//hud/Z", "ownerpolamount"))
        ' line1101's settlement-fee-payee is taken from H's settlement-agent, not from line1102's
        ' payee.
        Assert.Equal("Acme Title", Attr(converted, "//hud/L/line1101", "settlement-fee-payee"))
        Assert.NotNull(converted.SelectSingleNode("//hud/O/GFE21311"))
        ' filenum is a node the template lacks, so it does not survive the conversion.
        Assert.Null(converted.SelectSingleNode("//filenum"))
        ' Each folder gets a backup named Backup, then the folder name, then the date text,
        ' holding the file under its own name.
        Assert.True(File.Exists(Path.Combine(files, "BackupActive" & sDate, "good.xml")))
        Assert.True(File.Exists(Path.Combine(files, "BackupArchived" & sDate, "old.xml")))
        ' This run's truncated file replaces the one already set aside today: the content is
        ' "<hud><Z", not the earlier "<hud".
        Assert.Equal("<hud><Z", File.ReadAllText(Path.Combine(files, "BadActive" & sDate, "bad.xml")))
        Assert.False(Directory.Exists(Path.Combine(files, "oldActive")))
    End Sub

    ''' <summary>
    ''' An oldActive folder holding a file exists before the run. The run is expected to stop with
    ''' the Process button usable and that folder untouched.
    ''' </summary>
    <Fact>
    Public Sub ProcessStopsWithAMessageWhenTheOldFolderIsLeftFromAnEarlierRun()
        Dim files As String = NewFolder("Files")
        WriteFile(Directory.CreateDirectory(Path.Combine(files, "Active")).FullName, "good.xml", Old519)
        Dim leftOver As String = WriteFile(Directory.CreateDirectory(Path.Combine(files, "oldActive")).FullName, "x.xml", "<hud />")
        ' Bounds a run that never gives up: after 10 s the old folder goes and the rename can pass.
        Dim unblock As New Timer With {.Interval = 10000}
        ' A Forms timer's Tick runs on the message loop, so this deletion can only happen while
        ' the run pumps messages. It removes the whole leftover folder recursively.
        AddHandler unblock.Tick, Sub() Directory.Delete(Path.Combine(files, "oldActive"), True)

        Using form As New frmMain(), closer As Timer = CancelDialogs()
            form.Show()
            form.txt519.Text = files
            Application.DoEvents()
            ' Starting the timer only now makes its ten seconds count from the click.
            unblock.Start()
            form.cmdProcess.PerformClick()
            ' Disposing stops the timer. A leftover file that still exists afterwards therefore
            ' shows the run returned before the ten seconds were up.
            unblock.Dispose()

            Assert.True(form.cmdProcess.Enabled)
        End Using

        Assert.True(File.Exists(leftOver))
        ' The built good.xml was already written into TmpSDV under the files folder before the run
        ' stopped.
        Assert.True(File.Exists(Path.Combine(files, "TmpSDV", "good.xml")))
    End Sub

    ''' <summary>
    ''' SDVBuildFile takes no arguments and works through shared fields. SCRUBBER_FILE is the
    ''' template, SCRUBBED_FILE the old file and TEMPSCRUB_FOLDER the output folder, and it sets
    ''' NEWSDV_FILE to the file it writes.
    ''' </summary>
    <Fact>
    Public Sub SDVBuildFileFillsTheTemplatesAttributesFromTheOldFile()
        ' Here documents sits inside Z rather than at the root, and line5 is a node the template
        ' does not have.
        SCRUBBED_FILE = WriteFile(NewFolder(), "old.xml", "<hud><Z sales-amount=""$250,000.00""><documents><fields><requirements>Pay the taxes</requirements></fields></documents></Z>" &
                                  "<L><line808 description=""Appraisal"" /></L><line5 /></hud>")
        TEMPSCRUB_FOLDER = NewFolder("TmpSDV")

        SDVBuildFile()

        ' The output path is the output folder and the old file's name, joined with a backslash.
        Assert.Equal(TEMPSCRUB_FOLDER & "\old.xml", NEWSDV_FILE)
        Dim built As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("Appraisal", Attr(built, "//hud/L/line808", "description"))
        ' Attributes that the template has but the old file lacks, such as GFE on line808 and
        ' loan-amount on Z, are written empty.
        Assert.Equal("", Attr(built, "//hud/L/line808", "GFE"))
        Assert.Equal("$250,000.00", Attr(built, "//hud/Z", "sales-amount"))
        Assert.Equal("", Attr(built, "//hud/Z", "loan-amount"))
        Assert.Equal("Pay the taxes", built.SelectSingleNode("//hud/Z/documents/fields/requirements").InnerText)
        ' Nodes found only in the template, like line1131, are added although the old file has no
        ' such line.
        Assert.NotNull(built.SelectSingleNode("//hud/L/line1131"))
        Assert.Null(built.SelectSingleNode("//hud/line5"))
    End Sub

    <Fact>
    Public Sub SDVBuildFileWritesEachDocumentsEntryWithItsOwnValuesAndChildren()
        SCRUBBED_FILE = WriteFile(NewFolder(), "old.xml", "<hud><Z><documents>" &
                                  "<doc id=""1""><page n=""a"">One</page></doc><doc id=""2""><page n=""b"">Two</page><page n=""c"" /></doc>" &
                                  "<note>Call first</note><blank kind=""x"" /><fields><item v=""1"" /></fields></documents></Z></hud>")
        TEMPSCRUB_FOLDER = NewFolder("TmpSDV")

        SDVBuildFile()

        Dim docs As XmlNode = Load(NEWSDV_FILE).SelectSingleNode("//hud/Z/documents")
        ' Each doc is flattened to its id, then " n text" for every page (the text left out when
        ' empty), and the docs are joined with "|". "2 b Two c" shows doc 2 keeping both of its
        ' own pages, with page c still empty.
        Assert.Equal("1 a One|2 b Two c", String.Join("|", docs.SelectNodes("doc").Cast(Of XmlElement).Select(
                     Function(d) d.GetAttribute("id") & String.Concat(d.SelectNodes("page").Cast(Of XmlElement).Select(Function(p) " " & p.GetAttribute("n") & If(p.InnerText = "", "", " " & p.InnerText))))))
        Assert.Equal("Call first", docs.SelectSingleNode("note").InnerText)
        ' Childless elements keep their attributes, and nested elements such as fields/item are
        ' carried over too.
        Assert.Equal("x", docs.SelectSingleNode("blank/@kind").Value)
        Assert.Equal("1", docs.SelectSingleNode("fields/item/@v").Value)
    End Sub

    <Fact>
    Public Sub SDVBuildFileClosesAMissingOrEmptyDocumentsElement()
        ' One output folder serves both inputs. Each input is written as old.xml in a fresh
        ' folder, so the second build writes to the same output path as the first.
        TEMPSCRUB_FOLDER = NewFolder("TmpSDV")
        For Each old As String In {"<hud><Z sales-amount=""1"" /></hud>", "<hud><Z sales-amount=""1""><documents /></Z></hud>"}
            SCRUBBED_FILE = WriteFile(NewFolder(), "old.xml", old)

            SDVBuildFile()

            Dim built As XmlDocument = Load(NEWSDV_FILE)
            ' Whether documents is absent or empty, the built file has a childless documents
            ' element, and the rest of the template, such as GFE1309, is still written.
            Assert.False(built.SelectSingleNode("//hud/Z/documents").HasChildNodes)
            Assert.NotNull(built.SelectSingleNode("//hud/O/GFE1309"))
        Next
    End Sub

    ''' <summary>
    ''' A truncated old file makes SDVBuildFile throw XmlException, and nothing exists at the path
    ''' NEWSDV_FILE then names.
    ''' </summary>
    <Fact>
    Public Sub SDVBuildFileThrowsAndLeavesNoFileWhenTheOldFileIsNotXml()
        SCRUBBED_FILE = WriteFile(NewFolder(), "old.xml", "<hud><Z")
        TEMPSCRUB_FOLDER = NewFolder("TmpSDV")

        Assert.Throws(Of XmlException)(Sub() SDVBuildFile())

        Assert.False(File.Exists(NEWSDV_FILE))
    End Sub

    <Fact>
    Public Sub SDVBuildFileAndCompareSDVFileFollowATemplateWithADtdCommentsAndNesting()
        ' SCRUBBER_FILE is shared by every test, so the template path is kept here and put back in
        ' Finally even when an assertion fails.
        Dim template As String = SCRUBBER_FILE
        SCRUBBER_FILE = WriteFile(NewFolder(), "hud.xml", "<!DOCTYPE hud [<!ELEMENT hud ANY>]><hud>" &
                                  "<Z><party role=""""><name><first v="""" /></name></party></Z><L><!-- lines --><line808 description="""" /><party><name><last v="""" /></name></party></L></hud>")
        Try
            SCRUBBED_FILE = WriteFile(NewFolder(), "old.xml", "<hud><Z><party role=""buyer""><name><first v=""Ann"" /></name></party></Z><L><line808 description=""x"" /></L></hud>")
            TEMPSCRUB_FOLDER = NewFolder("TmpSDV")

            SDVBuildFile()

            Dim built As XmlDocument = Load(NEWSDV_FILE)
            Assert.Equal("buyer", Attr(built, "/hud/Z/party", "role"))
            Assert.Equal("Ann", Attr(built, "/hud/Z/party/name/first", "v"))
            ' One child under party and one under name show the template's nesting is followed
            ' without duplicating elements.
            Assert.Equal(1, built.SelectNodes("/hud/Z/party/*").Count)
            Assert.Equal(1, built.SelectNodes("/hud/Z/party/name/*").Count)
            ' L's party keeps the template's leaf although the old file has no party under L.
            Assert.Equal(1, built.SelectNodes("/hud/L/party/name/*").Count)

            ' The comment in L is no element to add, and line808 under H is not the one in L.
            UseDataFile("<hud><Z /><H><line808 description=""y"" /></H><L /></hud>")
            CompareSDVFile()
            Dim doc As XmlDocument = Load(NEWSDV_FILE)
            ' The added line808 takes the template's empty description, not H's "y".
            Assert.Equal("", Attr(doc, "/hud/L/line808", "description"))
            Assert.Equal("y", Attr(doc, "/hud/H/line808", "description"))
        Finally
            SCRUBBER_FILE = template
        End Try
    End Sub

    ''' <summary>
    ''' CompareSDVFile works on NEWSDV_FILE alone against the template. It adds missing sections
    ''' such as H and Z/documents, adds missing attributes as empty, and keeps existing values.
    ''' </summary>
    <Fact>
    Public Sub CompareSDVFileAddsMissingSectionsAndAttributes()
        UseDataFile("<hud><L><line808 description=""x"" /></L></hud>")

        CompareSDVFile()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.NotNull(doc.SelectSingleNode("//hud/H"))
        Assert.Equal("x", Attr(doc, "//hud/L/line808", "description"))
        Assert.Equal("", Attr(doc, "//hud/L/line808", "GFE"))
        Assert.Equal("", Attr(doc, "//hud/L/line1101", "PrintDetail"))
        Assert.Equal("", Attr(doc, "//hud/O/GFE1302", "B3-amountHUD"))
        Assert.NotNull(doc.SelectSingleNode("//hud/Z/documents"))
    End Sub

    ''' <summary>
    ''' AddNode takes an element name and its parent's path and writes the element into NEWSDV_FILE.
    ''' </summary>
    <Fact>
    Public Sub AddNodePlacesALineUnderJKOrLByItsNumber()
        UseDataFile("<hud><J /><K /><L /></hud>")

        AddNode("line250", "hud/J")
        AddNode("line450", "hud/K")
        AddNode("line808", "hud/L")
        ' With "hud" as the parent, the line lands directly under the root.
        AddNode("line350", "hud")

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.NotNull(doc.SelectSingleNode("/hud/J/line250"))
        Assert.NotNull(doc.SelectSingleNode("/hud/K/line450"))
        Assert.Equal("", Attr(doc, "/hud/L/line808", "buyer-amount"))
        Assert.NotNull(doc.SelectSingleNode("/hud/line350"))
    End Sub

    ''' <summary>
    ''' chkFields reads the named field's text from documents/fields in SCRUBBED_FILE and writes it
    ''' into Z of NEWSDV_FILE.
    ''' </summary>
    <Fact>
    Public Sub ChkFieldsFillsOnlyMissingText()
        SCRUBBED_FILE = WriteFile(NewFolder(), "old.xml", "<hud><Z><documents><fields><requirements>New requirement</requirements><exceptions>New exception</exceptions></fields></documents></Z></hud>")
        UseDataFile("<hud><Z exceptions=""""><requirements>Kept</requirements></Z></hud>")

        chkFields("requirements")
        chkFields("exceptions")

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        ' Element text already present is kept, while Z's attribute is still set from the old
        ' file.
        Assert.Equal("Kept", doc.SelectSingleNode("//hud/Z/requirements").InnerText)
        Assert.Equal("New requirement", Attr(doc, "//hud/Z", "requirements"))
        ' With an empty attribute and no element, both the element and the attribute get the old
        ' file's text.
        Assert.Equal("New exception", doc.SelectSingleNode("//hud/Z/exceptions").InnerText)
        Assert.Equal("New exception", Attr(doc, "//hud/Z", "exceptions"))
    End Sub

    <Fact>
    Public Sub Review800RollsUpLines808To811IntoTheirGFENodes()
        ' line808 has no poc-amount, rollup or GFE attribute, and O has no GFE808 yet.
        UseDataFile("<hud><L><line801 /><line808 description=""Appraisal"" buyer-amount=""150"" POCBy=""Buyer POC"" /></L><O /></hud>")

        Review800()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("Includes discount point of ", Attr(doc, "//hud/L/line801", "note"))
        ' line808 is marked rolled up and given its GFE label, and its POCBy is cleared. The new
        ' GFE808 takes the buyer-amount 150, with no poc-amount to add, and the description.
        Assert.Equal("1", Attr(doc, "//hud/L/line808", "rollup"))
        Assert.Equal("(GFE 3)", Attr(doc, "//hud/L/line808", "GFE"))
        Assert.Equal("", Attr(doc, "//hud/L/line808", "POCBy"))
        Assert.Equal("150", Attr(doc, "//hud/O/GFE808", "amountHUD"))
        Assert.Equal("Appraisal", Attr(doc, "//hud/O/GFE808", "description"))
    End Sub

    <Fact>
    Public Sub Review800bTotalsTheAddendumInto812AndMovesItsEntryToTheFirstFreeLine()
        ' 812 holds its own entry (Courier, FedEx, 60), while 813 and 814 hold 100 and 40; the
        ' data has no line815.
        UseDataFile("<hud><L>" & Line(812, "Courier", "FedEx", "60") & Line(813, "Survey", "", "100") & Line(814, "Binder", "", "40") & "</L></hud>")

        Review800b()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("Total of Addendum", Attr(doc, "//hud/L/line812", "description"))
        Assert.Equal("800 Section", Attr(doc, "//hud/L/line812", "payee"))
        ' 812 becomes the total: 60 + 100 + 40 = 200.
        Assert.Equal("200", Attr(doc, "//hud/L/line812", "buyer-amount"))
        ' Courier's entry lands on 815, a line the data file did not have.
        Assert.Equal("Courier", Attr(doc, "//hud/L/line815", "description"))
        Assert.Equal("60", Attr(doc, "//hud/L/line815", "buyer-amount"))
    End Sub

    <Fact>
    Public Sub Review900MovesAndTotalsTwoOrThreeFilledLines()
        ' 905 and 907 filled: 905's entry moves to 906, 905 totals 905 and 907, 999 all three.
        UseDataFile("<hud><L>" & Line(905, "A", "", "10") & Line(906) & Line(907, "C", "", "30") & Line(999) & "</L></hud>")
        ' 905 totals 10 + 30 = 40 after its own entry moves to 906.
        Review900()
        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("A", Attr(doc, "//hud/L/line906", "description"))
        Assert.Equal("10", Attr(doc, "//hud/L/line906", "buyer-amount"))
        Assert.Equal("Total of Addendum", Attr(doc, "//hud/L/line905", "description"))
        Assert.Equal("40", Attr(doc, "//hud/L/line905", "buyer-amount"))
        Assert.Equal("40", Attr(doc, "//hud/L/line999", "buyer-amount"))

        ' All three filled: 905's entry moves to 908, and 905 and 999 carry the total of all three.
        UseDataFile("<hud><L>" & Line(905, "A", "", "10") & Line(906, "B", "", "20") & Line(907, "C", "", "30") & Line(908) & Line(999) & "</L></hud>")
        ' 10 + 20 + 30 = 60.
        Review900()
        doc = Load(NEWSDV_FILE)
        Assert.Equal("A", Attr(doc, "//hud/L/line908", "description"))
        Assert.Equal("B", Attr(doc, "//hud/L/line906", "description"))
        Assert.Equal("60", Attr(doc, "//hud/L/line905", "buyer-amount"))
        Assert.Equal("60", Attr(doc, "//hud/L/line999", "buyer-amount"))

        ' Lines marked GFE roll up into their GFE node, which is added when O lacks it: with 906
        ' and 907 filled, 905 totals them; with 905 and 907, 905's entry moves down into 906.
        UseDataFile("<hud><L>" & Line(905) & Line(906, "B", "", "20").Replace("GFE=""""", "GFE=""GFE""") & Line(907, "C", "", "30") & Line(999) & "</L><O /></hud>")
        Review900()
        doc = Load(NEWSDV_FILE)
        ' GFE906 takes 906's own 20, and 905's total is 20 + 30 = 50.
        Assert.Equal("20", Attr(doc, "//hud/O/GFE906", "amountHUD"))
        Assert.Equal("(GFE 10)", Attr(doc, "//hud/L/line906", "GFE"))
        Assert.Equal("50", Attr(doc, "//hud/L/line905", "buyer-amount"))

        UseDataFile("<hud><L>" & Line(905, "A", "", "10").Replace("GFE=""""", "GFE=""GFE""") & Line(906) & Line(907, "C", "", "30") & Line(999) & "</L><O /></hud>")
        Review900()
        doc = Load(NEWSDV_FILE)
        ' GFE905 takes the 10 from 905's entry. The GFE label follows that entry down to 906, and
        ' 905 becomes the total.
        Assert.Equal("10", Attr(doc, "//hud/O/GFE905", "amountHUD"))
        Assert.Equal("(GFE 10)", Attr(doc, "//hud/L/line906", "GFE"))
        Assert.Equal("Total of Addendum", Attr(doc, "//hud/L/line905", "description"))
    End Sub

    <Fact>
    Public Sub Review1200And1300RollUpIncludedAmountsIntoTheirGFENodes()
        ' Replace puts include-amount in front of seller-amount. For 1209 it also sets poc-amount
        ' 75 and POCBy "Buyer POC" in place of the empty ones.
        UseDataFile("<hud><L>" & Line(1206, "Recording").Replace("seller", "include-amount=""100"" seller") &
                    Line(1209, "Tax stamps").Replace("seller", "include-amount=""500"" poc-amount=""75"" seller").Replace("poc-amount="""" POCBy=""""", "POCBy=""Buyer POC""") & "</L><O /></hud>")
        Review1200()
        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("Rollup to 1201", Attr(doc, "//hud/L/line1206", "GFE"))
        ' 1206 reports its include-amount as B2-amountHUD.
        Assert.Equal("100", Attr(doc, "//hud/O/GFE1206", "B2-amountHUD"))
        Assert.Equal("Rollup to 1201", Attr(doc, "//hud/L/line1209", "GFE"))
        Assert.Equal("Buyer", Attr(doc, "//hud/L/line1209", "POCBy"))
        ' For 1209 the POC is added, 500 + 75 = 575, and POCBy becomes Buyer.
        Assert.Equal("575", Attr(doc, "//hud/O/GFE1209", "amountHUD"))

        ' line1309 has no POCBy of its own after line1308's Buyer POC.
        UseDataFile("<hud><L>" & Line(1302, "Survey").Replace("seller", "include-amount=""50"" seller") &
                    Line(1308, "Pest").Replace("seller", "include-amount=""400"" poc-amount=""60"" seller").Replace("poc-amount="""" POCBy=""""", "POCBy=""Buyer POC""") &
                    "<line1309 description=""Repair"" payee="""" include-amount=""100"" poc-amount=""5"" GFE="""" rollup="""" /></L><O /></hud>")
        Review1300()
        doc = Load(NEWSDV_FILE)
        ' 1302 is labelled No Cap and reports its 50 as B3-amountHUD.
        Assert.Equal("No Cap", Attr(doc, "//hud/L/line1302", "GFE"))
        Assert.Equal("50", Attr(doc, "//hud/O/GFE1302", "B3-amountHUD"))
        Assert.Equal("Buyer", Attr(doc, "//hud/L/line1308", "POCBy"))
        ' 400 + 60 = 460, because 1308's POCBy is Buyer POC.
        Assert.Equal("460", Attr(doc, "//hud/O/GFE1308", "B3-amountHUD"))
        Assert.Equal("", Attr(doc, "//hud/L/line1309", "POCBy"))
        ' 1309's poc-amount of 5 is not added, giving 100 rather than 105.
        Assert.Equal("100", Attr(doc, "//hud/O/GFE1309", "B3-amountHUD"))
    End Sub

    <Fact>
    Public Sub ReviewZAddsPolicyAmountsFromSalesAndLoanAmountsWithoutOverwriting()
        UseDataFile("<hud><Z sales-amount=""$250,000.00"" loan-amount=""0"" loanterms-amount=""9"" /></hud>")

        ReviewZ()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        ' ownerpolamount comes from sales-amount stripped to 250000.
        Assert.Equal("250000", Attr(doc, "//hud/Z", "ownerpolamount"))
        ' A loan-amount of 0 leaves loanpolamount empty.
        Assert.Equal("", Attr(doc, "//hud/Z", "loanpolamount"))
        Assert.Equal("9", Attr(doc, "//hud/Z", "loanterms-amount"))
    End Sub
End Class
