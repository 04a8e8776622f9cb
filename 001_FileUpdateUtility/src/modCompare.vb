' Brings the data XML file at NEWSDV_FILE in line with the template XML file at SCRUBBER_FILE. It
' adds missing sections under hud and missing child elements. It copies missing attribute names
' from the template, with empty values. It also moves or removes elements that sit in the wrong
' place. Each helper loads the data file from disk, changes it and saves it again. A caller that
' holds the document in memory must therefore save before calling a helper and reload afterwards,
' as CompareSDVFile does. Most saves go to a .SAV file first, which SwitchFiles then swaps in for
' the data file.
Imports System.Xml
Module modCompare

    ''' <summary>
    ''' Writes to NEWSDV_FILE plus ".SAV" and swaps it in only after a successful save. If the save
    ''' throws, the data file on disk is left as it was.
    ''' </summary>
    Sub dsave(ByVal d1 As XmlDocument)
        Try
            d1.Save(NEWSDV_FILE & ".SAV")
        Catch ex As Exception
            ' The interval is in milliseconds, so this pauses for 2 ms before the error goes on to
            ' the caller.
            Call wait(2)
            Throw
        End Try
        SwitchFiles(NEWSDV_FILE)
    End Sub

    ''' <summary>
    ''' Overwrites NEWSDV_FILE in place, without the .SAV swap that dsave uses.
    ''' </summary>
    Sub fsave(ByVal d1 As XmlDocument)
        Try
            d1.Save(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(2)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For example, "data.xml.SAV" replaces "data.xml". Returns True when the .SAV file existed
    ''' and took the data file's place; a failed rename goes on to the caller.
    ''' </summary>
    Function SwitchFiles(ByVal fname As String, Optional ByVal savname As String = ".SAV") As Boolean
        SwitchFiles = False
        With My.Computer.FileSystem
            If .FileExists(fname & savname) Then
                Try
                    ' If the delete fails, the error is swallowed after a 2 ms pause, and the
                    ' rename below still runs.
                    .DeleteFile(fname)
                Catch ex As Exception
                    Call wait(2)
                End Try
                Try
                    .RenameFile(fname & savname, .GetName(fname))
                Catch ex As Exception
                    Call wait(1)
                    Throw
                End Try
                SwitchFiles = True
            End If
        End With

    End Function

    ''' <summary>
    ''' Does nothing if the data file fails to load or the node is absent, because the empty
    ''' document's lookup returns Nothing. It saves straight to the data file rather than through
    ''' dsave.
    ''' </summary>
    Sub RemoveNode(ByVal RemoveFromParent As String, ByVal nodeName As String)
        Dim ldoc1 As New XmlDocument
        Dim RemoveThisNode As XmlNode

        Try
            ldoc1.Load(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(1)
        End Try

        ' For "hud" the path is //hud/nodeName; for any other parent it is //hud/parent/nodeName.
        If RemoveFromParent = "hud" Then
            RemoveThisNode = ldoc1.SelectSingleNode("//" & RemoveFromParent & "/" & nodeName)
        Else
            RemoveThisNode = ldoc1.SelectSingleNode("//hud/" & RemoveFromParent & "/" & nodeName)
        End If

        ' The node is removed from the first element named RemoveFromParent. That element must be
        ' the node's parent, or RemoveChild throws.
        If Not IsNothing(RemoveThisNode) Then
            ' 2. Remove / Replace the node in the parent node
            ldoc1.GetElementsByTagName(RemoveFromParent).Item(0).RemoveChild(RemoveThisNode)
            ' 3. Save the result
            ldoc1.Save(NEWSDV_FILE)
            ldoc1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates nodeName only when //AddtoParent/nodeName is missing from the data file. The new
    ''' element is appended to the document root, not under AddtoParent, and is then routed into a
    ''' section by CheckNode.
    ''' </summary>
    Sub AddNode(ByVal nodeName As String, ByVal AddtoParent As String)
        Dim CheckScrubber As New XmlDocument
        Dim ldoc1 As New XmlDocument
        Dim FoundThisnode As XmlNode, ScrubberParent As XmlNode

        CheckScrubber.Load(SCRUBBER_FILE)
        ' The template element, if present, supplies the attribute names for the new element. If
        ' it is absent, the element is created with no attributes.
        ScrubberParent = CheckScrubber.SelectSingleNode("//" & AddtoParent & "/" & nodeName)

        Try
            ldoc1.Load(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(1)
        End Try
        FoundThisnode = ldoc1.SelectSingleNode("//" & AddtoParent & "/" & nodeName)

        If IsNothing(FoundThisnode) Then
            Dim x1node As XmlNode
            Dim ElemParent As XmlElement, xp1 As XmlAttribute, xp2 As XmlAttribute

            x1node = ldoc1.DocumentElement
            ElemParent = ldoc1.CreateElement(nodeName)


            If Not IsNothing(ScrubberParent) Then
                ' Only names are copied; each new attribute has an empty value. The GetNamedItem
                ' check skips a name that is already present.
                For Each xp1 In ScrubberParent.Attributes
                    If IsNothing(ElemParent.Attributes.GetNamedItem(xp1.Name)) Then
                        xp2 = ldoc1.CreateAttribute(xp1.Name)
                        ElemParent.Attributes.Append(xp2)
                    End If
                Next
            End If
            x1node.AppendChild(ElemParent)
            dsave(ldoc1)
            ldoc1 = Nothing

            'We dont want to show OuterInner Lines at the moment
            If nodeName <> "O" Then
                'Put them in their proper location
                If InStr(nodeName, "line") Then
                    Dim iLineNumber As Integer
                    ' Val reads the leading digits, so "line805" gives 805 and goes to L,
                    ' "line205" goes to J and "line450" goes to K. "line350" matches none of the
                    ' ranges and stays where AddNode put it. CheckNode looks under hud, so it
                    ' moves only a node found there.
                    iLineNumber = Val(Replace(nodeName, "line", ""))
                    If (iLineNumber > 700) Then
                        CheckNode("L", nodeName)
                    ElseIf (iLineNumber >= 100 And iLineNumber < 310) Then
                        CheckNode("J", nodeName)
                    ElseIf (iLineNumber >= 400 And iLineNumber < 610) Then
                        CheckNode("K", nodeName)
                    End If
                ElseIf InStr(nodeName, "GFE") Then
                    CheckNode("O", nodeName)
                End If
            End If
        End If
        FoundThisnode = Nothing : ldoc1 = Nothing : ScrubberParent = Nothing : CheckScrubber = Nothing
    End Sub

    ''' <summary>
    ''' Creates nodeName under hud itself when AddtoParent is "hud", otherwise under
    ''' hud/AddtoParent. Nothing changes when the node already exists.
    ''' </summary>
    Sub AddHudNode(ByVal nodeName As String, ByVal AddtoParent As String)
        Dim ldoc1 As New XmlDocument
        Dim FoundThisnode As XmlNode
        Dim ParentNode As XmlNode

        Try
            ldoc1.Load(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(1)
        End Try
        If AddtoParent = "hud" Then
            FoundThisnode = ldoc1.SelectSingleNode("//" & AddtoParent & "/" & nodeName)
        Else
            FoundThisnode = ldoc1.SelectSingleNode("//hud/" & AddtoParent & "/" & nodeName)
        End If

        If IsNothing(FoundThisnode) Then
            Dim Nodes As XmlNode
            Nodes = ldoc1.CreateElement(nodeName)

            If AddtoParent = "hud" Then
                ParentNode = ldoc1.SelectSingleNode("//" & AddtoParent)
            Else
                ParentNode = ldoc1.SelectSingleNode("//hud/" & AddtoParent)
            End If

            ' The "O" section always gets the text "." and fixed id and description attributes.
            If nodeName = "O" Then
                Dim FoundThisAtt As XmlAttribute
                Nodes.InnerText = "."
                FoundThisAtt = ldoc1.CreateAttribute("id")
                FoundThisAtt.Value = "O"
                Nodes.Attributes.Append(FoundThisAtt)
                FoundThisAtt = ldoc1.CreateAttribute("description")
                FoundThisAtt.Value = "GFE Values"
                Nodes.Attributes.Append(FoundThisAtt)
                FoundThisAtt = Nothing
            End If

            ' The parent section must already exist in the data file, or this line throws on
            ' Nothing.
            ParentNode.AppendChild(Nodes)
            dsave(ldoc1)
            ldoc1 = Nothing

            If nodeName <> "O" Then
                ' Runs after the save, so CheckNode reads the file that already holds the new
                ' node.
                CheckNode(AddtoParent, nodeName)
            End If
            Nodes = Nothing
        End If
        ParentNode = Nothing : FoundThisnode = Nothing : ldoc1 = Nothing
    End Sub

    Sub RemoveOrphanNodes()
        ' Each removal is tried even if an earlier one throws.
        On Error Resume Next

        RemoveNode("L", "data11")
        RemoveNode("L", "line11")

        RemoveNode("hud", "lendername")
        RemoveNode("hud", "buyer")
        RemoveNode("hud", "and")
        RemoveNode("hud", "filenum")
        RemoveNode("hud", "policy-datetime")
        RemoveNode("hud", "loannum")
        RemoveNode("hud", "commitmentdate")
    End Sub

    ''' <summary>
    ''' Moves documents into Z and deletes line1 through line99 from directly under hud. It then
    ''' makes sure an O element exists and runs CleanExistingNodes to move the remaining known
    ''' elements into their sections.
    ''' </summary>
    Sub clean519file()
        Dim ldoc1 As New XmlDocument
        Dim FoundThisnode As XmlNode

        Try
            ldoc1.Load(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(1)
        End Try

        CheckNode("Z", "documents")

        For i As Integer = 1 To 99
            RemoveNode("hud", "line" & i)
        Next
        ' Checks the document loaded at the start, before the removals. Those steps do not touch
        ' O, so the check still holds.
        FoundThisnode = ldoc1.SelectSingleNode("//hud/O")
        If IsNothing(FoundThisnode) Then
            AddNode("O", "hud")
        End If
        CleanExistingNodes()
    End Sub

    ''' <summary>
    ''' Moves nodeName from directly under RemoveFromParent to the end of the first element named
    ''' ValidParent, since AppendChild on a node already in the document detaches it first. An
    ''' element named ValidParent must exist; otherwise Item(0) is Nothing and the call throws.
    ''' </summary>
    Private Sub CheckNode(ByVal ValidParent As String, ByVal nodeName As String, Optional ByVal RemoveFromParent As String = "hud")
        Dim ldoc As New XmlDocument
        Dim FoundThisnode As XmlNode

        Try
            ldoc.Load(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(1)
        End Try

        FoundThisnode = ldoc.SelectSingleNode("//" & RemoveFromParent & "/" & nodeName)
        If Not IsNothing(FoundThisnode) Then
            ldoc.GetElementsByTagName(ValidParent).Item(0).AppendChild(FoundThisnode)
            dsave(ldoc)
            ldoc = Nothing
        End If
    End Sub


    Sub CleanExistingNodes()
        ' A missing target section raises an error here. The error is skipped so the remaining
        ' moves still run, and each move is saved before the next one loads the file.
        On Error Resume Next
        CheckNode("Z", "commitment-date")
        CheckNode("Z", "commitment-number")
        CheckNode("Z", "commitment-owner-poltyp")
        CheckNode("Z", "commitment-loan-poltyp")
        CheckNode("Z", "loan-policy-type")
        CheckNode("Z", "sales-policy-type")
        CheckNode("Z", "seller")
        CheckNode("Z", "ownerpolamount")
        CheckNode("Z", "loanpolamount")
        CheckNode("G", "propertyfulladdress")

        CheckNode("L", "line11")
        CheckNode("L", "line808")
        CheckNode("L", "line809")
        CheckNode("L", "line810")
        CheckNode("L", "line811")
        CheckNode("L", "line906")
        CheckNode("L", "line907")
        CheckNode("L", "line1008")
        CheckNode("L", "line1114")
        CheckNode("L", "line1115")
        CheckNode("L", "line1207")
        CheckNode("L", "line1208")
        CheckNode("L", "line1209")
        CheckNode("L", "line1210")
        CheckNode("L", "line1309")
        CheckNode("L", "line1310")
        CheckNode("L", "line1311")

        CheckNode("O", "GFE801")
        CheckNode("O", "GFE802")
        CheckNode("O", "GFE803")
        CheckNode("O", "GFE804")
        CheckNode("O", "GFE805")
        CheckNode("O", "GFE806")
        CheckNode("O", "GFE807")
        CheckNode("O", "GFE808")
        CheckNode("O", "GFE809")
        CheckNode("O", "GFE810")
        CheckNode("O", "GFE811")

        CheckNode("O", "GFE901")
        CheckNode("O", "GFE902")
        CheckNode("O", "GFE903")
        CheckNode("O", "GFE906")
        CheckNode("O", "GFE907")


        CheckNode("O", "GFE1001")
        CheckNode("O", "GFE1101")
        CheckNode("O", "GFE1103")
        CheckNode("O", "GFE1201")
        CheckNode("O", "GFE1203")
        CheckNode("O", "GFE1301")
        CheckNode("O", "GFE1310")
        CheckNode("O", "GFE1311")

        CheckNode("O", "GFEBucket11")

        CheckNode("O", "GFEBucket21")
        CheckNode("O", "GFEBucket22")
        CheckNode("O", "GFEBucket23")
        CheckNode("O", "GFEBucket24")

        CheckNode("O", "GFEBucket31")
        CheckNode("O", "GFEBucket32")
        CheckNode("O", "GFEBucket33")
        CheckNode("O", "GFEBucket34")

        CheckNode("O", "GFE31101")
        CheckNode("O", "GFE31103")
    End Sub

    ''' <summary>
    ''' Walks every child of the template's hud element as a section, then every element inside that
    ''' section. Any section or element missing from the data file is added through AddHudNode.
    ''' Missing attribute names are then copied onto the data element at hud/section/child.
    ''' </summary>
    Sub CompareSDVFile()
        Dim ldoc1 As New XmlDocument
        Dim ParentNode As XmlNode, ElemParent As XmlElement
        Dim lElem1 As XmlNodeList, lElem2 As XmlNodeList
        Dim ldoc As New XmlDocument
        Dim newnode As XmlElement
        Dim xp1 As XmlAttribute, xp2 As XmlAttribute
        Dim existChild As Boolean
        Dim existNode As Boolean
        Dim NodeEle2 As XmlNode

        ldoc.Load(SCRUBBER_FILE)
        Try
            ldoc1.Load(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(1)
        End Try

        Dim p As Integer = 0
        ParentNode = ldoc.SelectSingleNode("//hud")
        For Each OuterNodes As XmlNode In ParentNode
            Dim ValueParent As XmlNode
            existNode = False
            If OuterNodes.Name <> "#comment" Then
                ValueParent = ldoc1.SelectSingleNode("//hud/" & OuterNodes.Name)
                If IsNothing(ValueParent) Then
                    ' Attributes added so far are saved first, since the reload below drops them.
                    fsave(ldoc1)
                    ' ParentNode.Name is always "hud" here, so the new section goes directly under
                    ' hud.
                    AddHudNode(OuterNodes.Name, ParentNode.Name)
                    Try
                        ldoc1.Load(NEWSDV_FILE)
                    Catch ex As Exception
                        Call wait(1)
                    End Try
                    existNode = True
                End If
            End If

            For Each ChildNodes As XmlNode In OuterNodes
                ' Comments and text in a template section are not elements to add.
                If ChildNodes.NodeType <> XmlNodeType.Element Then Continue For
                existChild = False
                newnode = ldoc1.SelectSingleNode("//hud/" & OuterNodes.Name)
                ElemParent = ldoc.DocumentElement
                ' Searches the data file's section by tag name, so a child found only in another
                ' section is added to this one.
                lElem1 = newnode.GetElementsByTagName(ChildNodes.Name)
                ' This list covers the whole template, not just this section. If the template has
                ' <a x=""/> in one section and <a y=""/> in another, the data file's hud/section/a
                ' receives both x and y.
                lElem2 = ElemParent.GetElementsByTagName(ChildNodes.Name)
                If lElem1.Count = 0 Then
                    fsave(ldoc1)
                    AddHudNode(ChildNodes.Name, OuterNodes.Name)
                    Try
                        ldoc1.Load(NEWSDV_FILE)
                    Catch ex As Exception
                        Call wait(2)
                        dsave(ldoc1)
                        ldoc1.Load(NEWSDV_FILE)
                    End Try
                End If
                For Each ChildElements As XmlNode In lElem2
                    ' The lookup runs after any add and reload above, so it finds the element in
                    ' the current document.
                    NodeEle2 = ldoc1.SelectSingleNode("//hud/" & OuterNodes.Name & "/" & ChildNodes.Name)
                    If ChildNodes.Name = ChildElements.Name Then
                        For Each xp1 In ChildElements.Attributes
                            If IsNothing(NodeEle2.Attributes.GetNamedItem(xp1.Name)) Then
                                xp2 = ldoc1.CreateAttribute(xp1.Name)
                                NodeEle2.Attributes.Append(xp2)
                            End If
                        Next
                    End If

                    ' existNode is True only for a section created earlier in this pass.
                    If existNode = True Then
                        For Each ChildItemx As XmlNode In lElem1
                            If ChildNodes.Name = NodeEle2.Name Then
                                For Each xp1 In ChildNodes.Attributes
                                    xp2 = ldoc1.CreateAttribute(xp1.Name)
                                    NodeEle2.Attributes.Append(xp2)
                                Next
                            End If
                        Next
                    End If
                Next
            Next
        Next

        ' A failed final save is retried once after a 2 ms pause; a second failure goes on to the
        ' caller.
        Try
            ldoc1.Save(NEWSDV_FILE)
        Catch ex As Exception
            Call wait(2)
            ldoc1.Save(NEWSDV_FILE)
        End Try
        p = 0

        newnode = Nothing : ElemParent = Nothing : lElem1 = Nothing
        ldoc1 = Nothing : ParentNode = Nothing : ldoc = Nothing
    End Sub
End Module
