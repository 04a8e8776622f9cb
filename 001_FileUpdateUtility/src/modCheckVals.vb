' Copies four text values from the edited copy into the file SDVBuildFile wrote, placing each
' under hud/Z as a child element and as a same-named attribute, and filling only where these are
' missing or empty.
Imports System.Xml

Module modCheckVals


#Region "Homogenize Text"

    Public Sub chkFields(ByVal xfield As String)
        Dim objAttribute As XmlAttribute
        Dim version5SDV As New XmlDocument
        Dim objNewSDV As New XmlDocument
        Dim newSDVNode As XmlNode

        Dim subprogParent As XmlNode

        Dim xstrval As String = ""

        '------------OPEN FILES
        version5SDV.Load(SCRUBBED_FILE)
        objNewSDV.Load(NEWSDV_FILE)

        ' The source sits under documents/fields, the target directly under hud/Z. When an element
        ' or attribute must be created, hud/Z must exist in the new file.
        subprogParent = version5SDV.SelectSingleNode("//hud/Z/documents/fields/" & xfield)
        newSDVNode = objNewSDV.SelectSingleNode("//hud/Z/" & xfield)
        Dim subprogChild As XmlNode = objNewSDV.SelectSingleNode("//hud/Z")

        If Not IsNothing(subprogParent) Then
            xstrval = subprogParent.InnerText

            ' Empty source text compares equal to Nothing here, so nothing is added, though both
            ' files are still saved below.
            If xstrval <> Nothing Then
                If IsNothing(newSDVNode) Then
                    newSDVNode = objNewSDV.CreateElement(xfield)
                    newSDVNode.InnerText = xstrval
                    subprogChild.AppendChild(newSDVNode)

                Else
                    ' An existing non-empty value is kept.
                    If newSDVNode.InnerText = Nothing Then
                        newSDVNode.InnerText = xstrval
                    End If
                End If

                If IsNothing(subprogChild.Attributes.GetNamedItem(xfield)) Then
                    objAttribute = objNewSDV.CreateAttribute(xfield)
                    objAttribute.Value = xstrval
                    subprogChild.Attributes.Append(objAttribute)
                Else
                    If subprogChild.Attributes.GetNamedItem(xfield).Value = Nothing Then
                        subprogChild.Attributes.GetNamedItem(xfield).Value = xstrval
                    End If
                End If
            End If

            version5SDV.Save(SCRUBBED_FILE)
            objNewSDV.Save(NEWSDV_FILE)
        End If

        subprogParent = Nothing
        newSDVNode = Nothing
        subprogChild = Nothing
        version5SDV = Nothing
        objNewSDV = Nothing

    End Sub

    ''' <summary>
    ''' Each call reloads and saves both files, so every call works on the files the previous call
    ''' left on disk.
    ''' </summary>
    Public Sub chkAllText()

        chkFields("requirements")
        chkFields("exceptions")
        chkFields("legal-description")
        chkFields("schedule-b-exceptions")

    End Sub

#End Region

End Module
