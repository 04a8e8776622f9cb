' Generates the new settings file as XML text written piece by piece, not through a document save:
' SCRUBBER_FILE is the template for nesting, element names, attribute names and most element text,
' while SCRUBBED_FILE supplies attribute values. SDVBuildFile derives NEWSDV_FILE from the shared
' path settings, writes a fixed header, then walks the template from the root through four nested
' levels, looking each value up in the edited copy by element path. Under a "documents" element
' the walk switches to the edited copy, so those entries follow the edited file rather than the
' template. chkFields in modCheckVals loads NEWSDV_FILE afterwards, so this method must run first.
Imports System.Xml
Imports System.IO

''' <summary>
''' Builds the new settings file by walking the element structure of SCRUBBER_FILE and filling
''' attribute values from SCRUBBED_FILE at the same element path.
''' </summary>
Module modBuildSDVFile

#Region "Build New SDV File"

    ''' <summary>
    ''' Runs as one forward pass over a text writer, so each opening tag written in one branch is
    ''' closed in another; a change to the nesting must keep every open tag paired with its close.
    ''' </summary>
    Public Sub SDVBuildFile()

        Dim objSDVdoc As New XmlDocument
        Dim objScrubbedDoc As New XmlDocument
        Dim objNewSDVDoc As New XmlDocument
        Dim ProgParent As XmlNode, ProgChild As XmlNode
        Dim subprogChild As XmlNode, subprogParent As XmlNode
        Dim subprogGrandchild As XmlNode
        Dim docChild As XmlNode
        Dim fieldNode As XmlNode, fieldChild As XmlNode
        Dim sdvAttrib As XmlAttribute
        Dim xstrval As String = ""
        Dim objNewSDVFile As System.IO.StreamWriter

        Dim hasFiles As Boolean = True
        Dim hasLegal As Boolean = False



        ' The output name is chosen before SCRUBBED_FILE is defaulted below, since it is never
        ' empty after that step. With no edited copy, the name is the text SubStrBefore returns
        ' for the template path and ".xml", with "NEW.xml" appended.
        If SCRUBBED_FILE = "" Then
            NEWSDV_FILE = SubStrBefore(SCRUBBER_FILE, ".xml") & "NEW.xml"
        Else
            ' With an edited copy, the output goes to TEMPSCRUB_FOLDER, or the current folder when
            ' that is unset, under the part of SCRUBBED_FILE that SubStrAfterLast returns after
            ' the last directory separator.
            If TEMPSCRUB_FOLDER = "" Then TEMPSCRUB_FOLDER = "."
            NEWSDV_FILE = TEMPSCRUB_FOLDER & "\" & SubStrAfterLast(SCRUBBED_FILE, Path.DirectorySeparatorChar)
        End If


        ' With no edited copy, values are read back from the template itself.
        If SCRUBBED_FILE = "" Then SCRUBBED_FILE = SCRUBBER_FILE

        ' CreateText creates the file, or overwrites an existing one, as UTF-8.
        objNewSDVFile = File.CreateText(NEWSDV_FILE)

        ' The header is written before either document is loaded, so a load failure still reaches
        ' the Catch below, which deletes the file holding just this header.
        objNewSDVFile.Write("<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf)
        objNewSDVFile.Write("<!--  " & vbCrLf)
        objNewSDVFile.Write("      DTD Added SytatoDocs 5.1.10" & vbCrLf)
        objNewSDVFile.Write("      Encoding Declaration Added " & vbCrLf)
        objNewSDVFile.Write("  -->" & vbCrLf)
        objNewSDVFile.Write("<!--  " & vbCrLf)
        objNewSDVFile.Write("      Nodes Added 5.1.10 " & vbCrLf)
        objNewSDVFile.Write("      813-822,899, 906-915,999, 1211-1220,1299, 1312-1321,1399 Added - " & vbCrLf)
        objNewSDVFile.Write("      Attributes added programmatically" & vbCrLf)
        objNewSDVFile.Write("  -->" & vbCrLf)
        objNewSDVFile.WriteLine()

        ' Any exception in the loads or the walk closes the writer, deletes the unfinished file
        ' and goes on to the caller.
        Try
            '------------OPEN FILES
            objSDVdoc.Load(SCRUBBER_FILE)
            objScrubbedDoc.Load(SCRUBBED_FILE)

            For Each ProgParent In objSDVdoc.ChildNodes

                ' Only the root element gets past this test. The template's declaration, DTD and
                ' top-level comments are replaced by the header above.
                If ProgParent.Name = "xml" Or ProgParent.Name = "#comment" Or ProgParent.NodeType = XmlNodeType.DocumentType Then GoTo NextParent

                ' The root's opening tag is written by name alone, so attributes on the template
                ' root do not appear in the output.
                objNewSDVFile.WriteLine("<" & ProgParent.Name & ">" & vbCrLf)
                '------BUILDING ROOT NODE ON NEW SDV FILE
                If ProgParent.HasChildNodes Then

                    ' SelectNodes("*") yields element children only, so text, comments and
                    ' whitespace in the template are skipped at each level walked this way.
                    For Each ProgChild In ProgParent.SelectNodes("*")

                        objNewSDVFile.Write(vbTab & "<" & ProgChild.Name & " ")

                        '----------Write Parent Node Attributes to File
                        If ProgChild.Attributes.Count > 0 Then
                            For Each sdvAttrib In ProgChild.Attributes
                                ' Attributes come out in template order, each preceded by a line
                                ' break at this level and by a space at deeper levels.
                                objNewSDVFile.Write(vbCrLf)
                                ' The path starts with "//", so it matches the first element with
                                ' this parent and child name anywhere in the edited copy; when the
                                ' template repeats a name, every repeat gets the values of that
                                ' first match.
                                subprogParent = objScrubbedDoc.SelectSingleNode("//" & ProgParent.Name & "/" & ProgChild.Name)

                                ' A missing counterpart and a missing attribute both leave xstrval
                                ' as Nothing: GetNamedItem returns Nothing for an absent name,
                                ' reading its Value throws, and the Catch turns that into Nothing.
                                ' The template's own attribute value is never written, only its
                                ' name.
                                If IsNothing(subprogParent) Then
                                    xstrval = Nothing
                                Else
                                    Try
                                        xstrval = subprogParent.Attributes.GetNamedItem(sdvAttrib.Name).Value
                                    Catch ex As Exception
                                        xstrval = Nothing
                                    End Try
                                End If

                                objNewSDVFile.Write(sdvAttrib.Name & "=""" & XmlEncode(xstrval) & """")
                            Next
                        End If

                        ' HasChildNodes also counts text and comments, so a second-level element
                        ' holding only text is opened and closed here, and its text is not
                        ' written.
                        If ProgChild.HasChildNodes Then   '----------Is Parent Node a Parent??
                            objNewSDVFile.Write(">" & vbCrLf)
                            For Each subprogChild In ProgChild.SelectNodes("*")
                                '----DO SAME FOR GRANDCHILD NODES
                                '------BUILDING PARENT NODE ON NEW SDV FILE
                                objNewSDVFile.Write(vbTab & vbTab & "<" & subprogChild.Name & " ")
                                If subprogChild.Attributes.Count > 0 Then
                                    For Each sdvAttrib In subprogChild.Attributes
                                        objNewSDVFile.Write(" ")
                                        ' Same first-match lookup, one level deeper.
                                        subprogParent = objScrubbedDoc.SelectSingleNode("//" & ProgParent.Name & "/" & ProgChild.Name & "/" & subprogChild.Name)

                                        If IsNothing(subprogParent) Then
                                            xstrval = Nothing
                                        Else
                                            Try
                                                xstrval = subprogParent.Attributes.GetNamedItem(sdvAttrib.Name).Value
                                            Catch ex As Exception
                                                xstrval = Nothing
                                            End Try
                                        End If

                                        objNewSDVFile.Write(sdvAttrib.Name & "=""" & XmlEncode(xstrval) & """")
                                        ' Visual Basic compares a string with Nothing as if with
                                        ' an empty string, so an empty "files" value in the
                                        ' template also sets the flag.
                                        If sdvAttrib.Name = "files" And sdvAttrib.Value = Nothing Then
                                            hasFiles = False
                                        End If
                                    Next
                                End If

                                ' The counterpart is fetched again outside the attribute loop,
                                ' because the branches below need it also for elements that have
                                ' no attributes.
                                subprogGrandchild = objScrubbedDoc.SelectSingleNode("//" & ProgParent.Name & "/" & ProgChild.Name & "/" & subprogChild.Name)

                                ' And binds tighter than Or, so this reads: (template text and not
                                ' "documents") or (counterpart exists and not "documents"), for an
                                ' element with no child elements in the template. A "documents"
                                ' element never takes this branch.
                                If (subprogChild.InnerText <> "" And subprogChild.Name <> "documents" Or (Not (IsNothing(subprogGrandchild))) And subprogChild.Name <> "documents") And IsNothing(subprogChild.SelectSingleNode("*")) Then
                                    objNewSDVFile.Write(">")

                                    If subprogChild.Name <> "documents" Then

                                        ' Template text wins; the edited copy's text is used only
                                        ' when the template element is empty. Template <title/>
                                        ' with edited <title>Deed</title> gives
                                        ' <title>Deed</title>, while template <title>A</title>
                                        ' stays A. The branch is entered only with template text
                                        ' or a counterpart, so subprogGrandchild is set whenever
                                        ' the ElseIf reads it.
                                        If subprogChild.InnerText <> Nothing Then
                                            objNewSDVFile.Write(XmlEncode(subprogChild.InnerText))
                                        ElseIf subprogGrandchild.InnerText <> Nothing Then
                                            objNewSDVFile.Write(XmlEncode(subprogGrandchild.InnerText))
                                        End If

                                        objNewSDVFile.Write("</" & subprogChild.Name & ">" & vbCrLf)
                                    Else
                                        objNewSDVFile.Write(vbCrLf)
                                    End If

                                ElseIf subprogChild.Name = "documents" Then
                                    ' A "documents" element that the edited copy lacks, or holds
                                    ' empty, is self-closed.
                                    If IsNothing(subprogGrandchild) OrElse Not subprogGrandchild.HasChildNodes Then
                                        ' A self-closed "documents" gets no closing tag; that is
                                        ' written only in the opened case, after its entries.
                                        objNewSDVFile.Write("/>" & vbCrLf)
                                    Else
                                        objNewSDVFile.Write(">")
                                    End If

                                    ' Entries under "documents" are iterated from the edited copy,
                                    ' not the template, so the output follows the edited file's
                                    ' entry count and order; the template's entries here are not
                                    ' consulted.
                                    If Not IsNothing(subprogGrandchild) AndAlso subprogGrandchild.HasChildNodes Then
                                        For Each subprogParent In objScrubbedDoc.SelectNodes("//" & ProgParent.Name & "/" & ProgChild.Name & "/" & subprogChild.Name & "/*")
                                            objNewSDVFile.Write(vbTab & vbTab & vbTab & "<" & subprogParent.Name)

                                            '--write out attributes for subgrandchildren
                                            If subprogParent.Attributes.Count > 0 Then
                                                ' Attribute names also come from the edited entry,
                                                ' so each entry carries whatever attributes the
                                                ' edited copy gives it.
                                                For Each sdvAttrib In subprogParent.Attributes
                                                    objNewSDVFile.Write(" ")

                                                    ' Each entry keeps its own values, also where
                                                    ' siblings share a name.
                                                    subprogGrandchild = subprogParent
                                                    If IsNothing(subprogGrandchild) Then
                                                        xstrval = Nothing
                                                    Else
                                                        Try
                                                            xstrval = subprogGrandchild.Attributes.GetNamedItem(sdvAttrib.Name).Value
                                                        Catch ex As Exception
                                                            xstrval = Nothing
                                                        End Try
                                                    End If

                                                    objNewSDVFile.Write(vbTab & vbTab & vbTab & " " & sdvAttrib.Name & "=""" & XmlEncode(xstrval) & """")

                                                Next
                                            End If
                                            ' The text of an entry with child elements, such as
                                            ' "fields", is the text of its descendants, so only the
                                            ' opening tag is written here. Its children follow
                                            ' below. An entry with no content is self-closed.
                                            If subprogParent.HasChildNodes Then
                                                objNewSDVFile.Write(">")
                                                If IsNothing(subprogParent.SelectSingleNode("*")) Then
                                                    objNewSDVFile.Write(XmlEncode(subprogParent.InnerText))
                                                    objNewSDVFile.Write("</" & subprogParent.Name & ">" & vbCrLf)
                                                Else
                                                    objNewSDVFile.Write(vbCrLf)
                                                End If
                                            Else
                                                objNewSDVFile.Write("/>" & vbCrLf)
                                            End If

                                            ' Entry children are copied one level down only; each
                                            ' is written with its whole InnerText, which for a
                                            ' child holding elements joins the text of its
                                            ' descendants.
                                            If Not IsNothing(subprogParent.SelectSingleNode("*")) Then
                                                For Each docChild In subprogParent.SelectNodes("*")
                                                    objNewSDVFile.Write(vbTab & vbTab & vbTab & vbTab & "<" & docChild.Name)

                                                    If docChild.Attributes.Count > 0 Then
                                                        For Each sdvAttrib In docChild.Attributes
                                                            objNewSDVFile.Write(" ")

                                                            ' The child itself is the value source, as for its
                                                            ' entry.
                                                            subprogGrandchild = docChild
                                                            If IsNothing(subprogGrandchild) Then
                                                                xstrval = Nothing
                                                            Else
                                                                Try
                                                                    xstrval = subprogGrandchild.Attributes.GetNamedItem(sdvAttrib.Name).Value
                                                                Catch ex As Exception
                                                                    xstrval = Nothing
                                                                End Try
                                                            End If

                                                            objNewSDVFile.Write(vbTab & vbTab & vbTab & vbTab & " " & sdvAttrib.Name & "=""" & XmlEncode(xstrval) & """")
                                                        Next
                                                    End If
                                                    ' An empty child is written as an open and close
                                                    ' pair, not self-closed.
                                                    If docChild.InnerText <> "" Then
                                                        objNewSDVFile.Write(">")
                                                        objNewSDVFile.Write(XmlEncode(docChild.InnerText))
                                                        objNewSDVFile.Write("</" & docChild.Name & ">" & vbCrLf)
                                                    Else
                                                        objNewSDVFile.Write(">")
                                                        objNewSDVFile.Write("</" & docChild.Name & ">" & vbCrLf)
                                                    End If
                                                Next
                                                ' Matches the bare ">" written above for an entry
                                                ' that has child elements.
                                                objNewSDVFile.Write(vbTab & vbTab & vbTab & "</" & subprogParent.Name & ">" & vbCrLf)
                                            End If
                                        Next
                                        ' Reached only when "documents" was opened with ">", never
                                        ' after its "/>".
                                        objNewSDVFile.Write(vbTab & vbTab & "</" & subprogChild.Name & ">" & vbCrLf)
                                    End If

                                ElseIf subprogChild.HasChildNodes And subprogChild.Name <> "documents" Then
                                    objNewSDVFile.Write(">" & vbCrLf)
                                    For Each fieldNode In subprogChild.SelectNodes("*")

                                        objNewSDVFile.Write(vbTab & vbTab & vbTab & "<" & fieldNode.Name)

                                        '--write out attributes for subgrandchildren
                                        If fieldNode.Attributes.Count > 0 Then
                                            For Each sdvAttrib In fieldNode.Attributes
                                                objNewSDVFile.Write(" ")

                                                ' Lookups stay path-based, so sibling fields with
                                                ' the same name all read the first matching edited
                                                ' element, unlike under "documents".
                                                subprogGrandchild = objScrubbedDoc.SelectSingleNode("//" & ProgParent.Name & "/" & ProgChild.Name & "/" & subprogChild.Name & "/" & fieldNode.Name)
                                                If IsNothing(subprogGrandchild) Then
                                                    xstrval = Nothing
                                                Else
                                                    Try
                                                        xstrval = subprogGrandchild.Attributes.GetNamedItem(sdvAttrib.Name).Value
                                                    Catch ex As Exception
                                                        xstrval = Nothing
                                                    End Try
                                                End If

                                                objNewSDVFile.Write(vbTab & vbTab & vbTab & " " & sdvAttrib.Name & "=""" & XmlEncode(xstrval) & """")

                                            Next
                                        End If
                                        ' The same rule applies: for an element with child
                                        ' elements, write only the opening tag and let the
                                        ' children supply the content.
                                        If fieldNode.HasChildNodes Then
                                            objNewSDVFile.Write(">")
                                            If IsNothing(fieldNode.SelectSingleNode("*")) Then
                                                ' A leaf field's text is the template's, not the
                                                ' edited copy's.
                                                objNewSDVFile.Write(XmlEncode(fieldNode.InnerText))
                                                objNewSDVFile.Write("</" & fieldNode.Name & ">" & vbCrLf)
                                            Else
                                                objNewSDVFile.Write(vbCrLf)
                                            End If
                                        End If

                                        ' A field with child elements is opened above and closed
                                        ' after its children; one with text only was closed above;
                                        ' one with no child nodes is self-closed here.
                                        If Not IsNothing(fieldNode.SelectSingleNode("*")) Then
                                            For Each fieldChild In fieldNode.SelectNodes("*")
                                                objNewSDVFile.Write(vbTab & vbTab & vbTab & vbTab & "<" & fieldChild.Name)

                                                If fieldChild.Attributes.Count > 0 Then
                                                    For Each sdvAttrib In fieldChild.Attributes
                                                        objNewSDVFile.Write(" ")

                                                        ' Same first-match lookup, one level deeper again.
                                                        subprogGrandchild = objScrubbedDoc.SelectSingleNode("//" & ProgParent.Name & "/" & ProgChild.Name & "/" & subprogChild.Name & "/" & fieldNode.Name & "/" & fieldChild.Name)
                                                        If IsNothing(subprogGrandchild) Then
                                                            xstrval = Nothing
                                                        Else
                                                            Try
                                                                xstrval = subprogGrandchild.Attributes.GetNamedItem(sdvAttrib.Name).Value
                                                            Catch ex As Exception
                                                                xstrval = Nothing
                                                            End Try
                                                        End If

                                                        objNewSDVFile.Write(vbTab & vbTab & vbTab & vbTab & " " & sdvAttrib.Name & "=""" & XmlEncode(xstrval) & """")
                                                    Next
                                                End If
                                                ' Child text is again taken from the template.
                                                If fieldChild.InnerText <> "" Then
                                                    objNewSDVFile.Write(">")
                                                    objNewSDVFile.Write(XmlEncode(fieldChild.InnerText))
                                                    objNewSDVFile.Write("</" & fieldChild.Name & ">" & vbCrLf)
                                                Else
                                                    objNewSDVFile.Write(">")
                                                    objNewSDVFile.Write("</" & fieldChild.Name & ">" & vbCrLf)
                                                End If
                                            Next
                                            objNewSDVFile.Write(vbTab & vbTab & vbTab & "</" & fieldNode.Name & ">" & vbCrLf)
                                        ElseIf Not fieldNode.HasChildNodes Then
                                            objNewSDVFile.Write("/>" & vbTab & vbCrLf)
                                        End If

                                    Next
                                    objNewSDVFile.Write(vbTab & vbTab & "</" & subprogChild.Name & ">" & vbCrLf)
                                Else
                                    ' Reached for a non-"documents" element with no child nodes
                                    ' and no counterpart in the edited copy; it is written
                                    ' self-closed with its attributes only.
                                    objNewSDVFile.Write("/>" & vbCrLf)
                                End If

                            Next
                            objNewSDVFile.Write("</" & ProgChild.Name & ">" & vbCrLf & vbCrLf)
                        Else   '------------IS NOT A PARENT NODE
                            ' A second-level element with no child nodes at all is self-closed,
                            ' followed by a marker comment.
                            objNewSDVFile.Write("/>" & vbTab & "<!-- End Parent Node -->" & vbCrLf & vbCrLf)

                        End If

                    Next
                    objNewSDVFile.Write(vbCrLf)
                End If

                objNewSDVFile.WriteLine("</" & ProgParent.Name & ">" & vbCrLf)
                objNewSDVFile.Write(vbCrLf)

NextParent:

            Next
        Catch ex As Exception
            ' The writer is closed before the delete, because File.Delete fails on a file still
            ' held open; Throw then passes the original exception on unchanged.
            objNewSDVFile.Close()
            File.Delete(NEWSDV_FILE)
            Throw
        End Try

        objNewSDVFile.Close()

        objScrubbedDoc = Nothing
        objSDVdoc = Nothing


    End Sub



#End Region

End Module
