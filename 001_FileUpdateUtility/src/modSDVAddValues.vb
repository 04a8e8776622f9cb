' Applies a series of fix-up passes to the XML file at NEWSDV_FILE, one public sub per pass. Each
' sub loads the file into its own XmlDocument, edits attributes on nodes under hud (Z, L, O, H and
' documents), and saves the document back to the same path. Nothing is shared in memory between
' the subs, so the file is the only shared state and each pass starts from whatever was last
' saved. When a pass calls AddNode or RemoveNode, it writes its pending edits with dsave first and
' reloads the file afterwards, then re-selects any nodes it still holds. Recurring steps copy L
' line amounts into matching O GFE entries, set rollup and GFE tags, and shorten POCBy values such
' as "Buyer POC" to "Buyer".
Option Explicit On

Imports System.Xml

Module modSDVAddValues


    ''' <summary>
    ''' Adds three amount attributes to hud/Z, each only when it is missing, so existing values are
    ''' kept and a second run changes nothing. ownerpolamount is seeded from sales-amount, and
    ''' loanpolamount and loanterms-amount are both seeded from loan-amount. If Z is absent, the
    ''' file is still saved with no changes.
    ''' </summary>
    Public Sub ReviewZ()
        Dim ndHud As XmlNode
        Dim dhud As XmlDocument, NewAttr As XmlAttribute
        Dim dcheck As Double
        dhud = New XmlDocument
        ' No error handler is active yet, so a missing or malformed file raises to the caller
        ' here.
        dhud.Load(NEWSDV_FILE)
        ndHud = dhud.SelectSingleNode("//hud/Z")
        If Not IsNothing(ndHud) Then
            'add tag to Z  for owners title policy 
            If IsNothing(ndHud.Attributes.GetNamedItem("ownerpolamount")) Then

                NewAttr = dhud.CreateAttribute("ownerpolamount")
                ' sales-amount must exist on Z. GetNamedItem returns Nothing for a missing
                ' attribute, and reading .Value on that throws before the error handler is set up.
                dcheck = ParseDbl(UnFormatString(ndHud.Attributes.GetNamedItem("sales-amount").Value))
                ' A positive amount is stored as its number text, and zero or a negative result is
                ' stored as an empty string. For example, a parsed 150000 becomes "150000" and a
                ' parsed 0 becomes "".
                NewAttr.Value = IIf(dcheck > 0, dcheck, "")
                ndHud.Attributes.Append(NewAttr)
            End If
            If IsNothing(ndHud.Attributes.GetNamedItem("loanpolamount")) Then
                NewAttr = dhud.CreateAttribute("loanpolamount")
                dcheck = ParseDbl(UnFormatString(ndHud.Attributes.GetNamedItem("loan-amount").Value))
                NewAttr.Value = IIf(dcheck > 0, dcheck, "")
                ndHud.Attributes.Append(NewAttr)
            End If
            If IsNothing(ndHud.Attributes.GetNamedItem("loanterms-amount")) Then
                NewAttr = dhud.CreateAttribute("loanterms-amount")
                ' This reads the same loan-amount source as loanpolamount, so when both attributes
                ' are created in one run they hold identical text.
                dcheck = ParseDbl(UnFormatString(ndHud.Attributes.GetNamedItem("loan-amount").Value))
                NewAttr.Value = IIf(dcheck > 0, dcheck, "")
                ndHud.Attributes.Append(NewAttr)
            End If

        End If
        wait(25)
        ' From this point, a failing Save jumps to the empty errorsave label and the sub returns
        ' without raising. Errors before this point, such as a failed Load, still reach the
        ' caller.
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        ndHud = Nothing : dhud = Nothing
        Exit Sub
errorsave:

    End Sub

    ''' <summary>
    ''' Removes hud/L/line1 when it is present. On Error Resume Next covers the whole sub, so a
    ''' failed load, removal or save is stepped over and the next statement runs.
    ''' </summary>
    Public Sub ReviewJ()

        Dim ndHudj As XmlNode
        Dim dhudj As XmlDocument
        dhudj = New XmlDocument

        On Error Resume Next
        dhudj.Load(NEWSDV_FILE)

        'remove line1 from L so that pdf prints category right
        ndHudj = dhudj.SelectSingleNode("//hud/L/line1")
        If Not IsNothing(ndHudj) Then
            RemoveNode("L", "line1")
            ' RemoveNode changed the file, not dhudj, so the document is reloaded here. Saving the
            ' old in-memory copy instead would write line1 back.
            dhudj.Load(NEWSDV_FILE)
        End If

        dhudj.Save(NEWSDV_FILE)

        ndHudj = Nothing : dhudj = Nothing
    End Sub

    Public Sub Review800()
        Dim ndHud As XmlNode
        Dim dhud As XmlDocument, NewAttr As XmlAttribute, cAttr As XmlAttribute, cAttr2 As XmlAttribute, NdHud2 As XmlNode, cAttr5 As XmlAttribute
        Dim cAttr6 As XmlAttribute
        Dim icount As Integer, dcheck As Double, dcheck2 As Double, catstr1 As String
        Dim pAttr As XmlAttribute, cAttr3 As XmlAttribute, cAttr4 As XmlAttribute, alpoc As Double

        dhud = New XmlDocument
        dhud.Load(NEWSDV_FILE)
        ' line801 must exist, because its attributes are used below without a Nothing check.
        ndHud = dhud.SelectSingleNode("//hud/L/line801")


        ' The note ends up with the fixed text whether or not it already had a value. Creating the
        ' attribute first covers files where it is absent.
        If IsNothing(ndHud.Attributes.GetNamedItem("note")) Then
            NewAttr = dhud.CreateAttribute("note")
            NewAttr.Value = "Includes discount point of "
            ndHud.Attributes.Append(NewAttr)
        Else
            ndHud.Attributes.GetNamedItem("note").Value = "Includes discount point of "

        End If
        ' Missing line numbers in the range are skipped, so gaps between lines are allowed.
        For icount = 804 To 817
            ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)
            If Not IsNothing(ndHud) Then
                If icount >= 808 And icount <= 811 Then
                    cAttr = ndHud.Attributes.GetNamedItem("buyer-amount")
                    cAttr2 = ndHud.Attributes.GetNamedItem("poc-amount")

                    ' A line qualifies if either amount attribute exists, even when its text is
                    ' empty. A qualifying line must then also carry a description attribute.
                    If Not IsNothing(cAttr) Or Not IsNothing(cAttr2) Then

                        catstr1 = ndHud.Attributes.GetNamedItem("description").Value
                        ' A missing amount counts as 0.
                        dcheck = ParseDbl(cAttr?.Value)
                        dcheck2 = ParseDbl(cAttr2?.Value)

                        ' rollup and GFE are created empty when absent, so the assignments that
                        ' follow find an attribute to set.
                        pAttr = ndHud.Attributes.GetNamedItem("rollup")
                        If IsNothing(pAttr) Then
                            ndHud.Attributes.Append(dhud.CreateAttribute("rollup"))
                        End If
                        ndHud.Attributes.GetNamedItem("rollup").Value = "1"
                        cAttr6 = ndHud.Attributes.GetNamedItem("GFE")
                        If IsNothing(cAttr6) Then
                            ndHud.Attributes.Append(dhud.CreateAttribute("GFE"))
                        End If
                        ndHud.Attributes.GetNamedItem("GFE").Value = "(GFE 3)"

                        ' The O node name reuses the line number, so line809 maps to hud/O/GFE809.
                        NdHud2 = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                        If IsNothing(NdHud2) Then

                            ' AddNode works on the file, so the edits so far are saved first and
                            ' the line is looked up again in the reloaded file.
                            dsave(dhud)
                            AddNode("GFE" & icount, "hud/O")
                            dhud.Load(NEWSDV_FILE)
                            NdHud2 = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                            ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)

                        End If
                        ' amountHUD holds the buyer amount plus the POC amount. Buyer 150 and POC
                        ' 50 give 200, and POC 50 alone gives 50. The O node, whether found or
                        ' just created, must carry amountHUD, description and rollup, since these
                        ' are assigned without checks.
                        NdHud2.Attributes.GetNamedItem("amountHUD").Value = dcheck + dcheck2
                        NdHud2.Attributes.GetNamedItem("description").Value = catstr1
                        NdHud2.Attributes.GetNamedItem("rollup").Value = "1"
                        ' POCBy is rewritten only when a poc-amount attribute exists: "Lender POC"
                        ' becomes "Lender", and any value outside the four cases is left as it is.
                        ' Without poc-amount, POCBy is cleared. The shortened values no longer
                        ' match any case, so a rerun leaves them alone.
                        If Not IsNothing(cAttr2) Then
                            Select Case ndHud.Attributes.GetNamedItem("POCBy").Value
                                Case "Buyer POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                                Case "Lender POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Lender"
                                Case "Other POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Other"
                                Case "Seller POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Seller"
                            End Select
                        Else
                            ndHud.Attributes.GetNamedItem("POCBy").Value = ""
                        End If
                    End If

                Else
                    If icount >= 808 Then
                        ndHud.Attributes.GetNamedItem("GFE").Value = ""
                        ndHud.Attributes.GetNamedItem("rollup").Value = ""
                    End If
                    ' Same POCBy rule as on the rollup lines: shorten when poc-amount exists,
                    ' otherwise blank.
                    cAttr2 = ndHud.Attributes.GetNamedItem("poc-amount")
                    If Not IsNothing(cAttr2) Then
                        Select Case ndHud.Attributes.GetNamedItem("POCBy").Value
                            Case "Buyer POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                            Case "Lender POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Lender"
                            Case "Other POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Other"
                            Case "Seller POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Seller"
                        End Select
                    Else
                        ndHud.Attributes.GetNamedItem("POCBy").Value = ""

                    End If

                End If
            End If
        Next
        wait(25)
        ' As in the other passes, a failed Save ends the sub quietly through errorsave.
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        ndHud = Nothing : dhud = Nothing : cAttr = Nothing : cAttr2 = Nothing
        Exit Sub
errorsave:


    End Sub

    Public Sub Review800b()
        Dim ndHud As XmlNode
        Dim dhud As XmlDocument, NewAttr As XmlAttribute, cAttr As XmlAttribute, cAttr2 As XmlAttribute, NdHud2 As XmlNode
        Dim icount As Integer, dcheck As Double, dbcheck As Double, dsell As Double

        Dim desc8 As String = ""
        Dim payee8 As String = ""
        Dim pocby8 As String = ""
        Dim pocamt8 As Double = 0
        Dim buyamt8 As Double = 0
        Dim selamt8 As Double = 0

        dhud = New XmlDocument
        dhud.Load(NEWSDV_FILE)

        ' 812 is read before anything changes, so its description, payee, POCBy and three amounts
        ' can be restored or moved later. If 812 is absent, these keep their empty and zero
        ' defaults.
        ndHud = dhud.SelectSingleNode("//hud/L/line812")
        If Not IsNothing(ndHud) Then
            desc8 = ndHud.Attributes.GetNamedItem("description").Value
            payee8 = ndHud.Attributes.GetNamedItem("payee").Value
            pocby8 = ndHud.Attributes.GetNamedItem("POCBy").Value
            pocamt8 = ParseDbl(ndHud.Attributes.GetNamedItem("poc-amount").Value)
            buyamt8 = ParseDbl(ndHud.Attributes.GetNamedItem("buyer-amount").Value)
            selamt8 = ParseDbl(ndHud.Attributes.GetNamedItem("seller-amount").Value)
        End If

        ' 812's fields are blanked only when 813 exists. NdHud2 serves only as a presence test
        ' here and is reused by the loop below.
        NdHud2 = dhud.SelectSingleNode("//hud/L/line813")
        If Not IsNothing(NdHud2) Then
            ndHud.Attributes.GetNamedItem("description").Value = ""
            ndHud.Attributes.GetNamedItem("payee").Value = ""
            ndHud.Attributes.GetNamedItem("POCBy").Value = ""
            ndHud.Attributes.GetNamedItem("poc-amount").Value = ""
            ndHud.Attributes.GetNamedItem("buyer-amount").Value = ""
            ndHud.Attributes.GetNamedItem("seller-amount").Value = ""
        End If

        dcheck = 0 : dbcheck = 0 : dsell = 0
        'now do total for remaining 800 entries
        For icount = 813 To 817
            NdHud2 = dhud.SelectSingleNode("//hud/L/line" & icount)

            If IsNothing(NdHud2) Then Exit For
            dcheck += ParseDbl(NdHud2.Attributes.GetNamedItem("poc-amount").Value)
            dbcheck += ParseDbl(NdHud2.Attributes.GetNamedItem("buyer-amount").Value)
            dsell += ParseDbl(NdHud2.Attributes.GetNamedItem("seller-amount").Value)

        Next
        Dim dtest As Double
        ' dtest only chooses the branch, and 812's own amounts are not part of it. An 812 with
        ' amounts but empty or missing lines from 813 on is therefore restored unchanged.
        dtest = dcheck + dbcheck + dsell

        ' put original 812 back if no 800 entries
        If dtest = 0 Then
            ' The restored amount attributes get the parsed numbers written back, not their
            ' original text.
            ndHud.Attributes.GetNamedItem("description").Value = desc8
            ndHud.Attributes.GetNamedItem("payee").Value = payee8
            ndHud.Attributes.GetNamedItem("POCBy").Value = pocby8
            ndHud.Attributes.GetNamedItem("poc-amount").Value = pocamt8
            ndHud.Attributes.GetNamedItem("buyer-amount").Value = buyamt8
            ndHud.Attributes.GetNamedItem("seller-amount").Value = selamt8
            dsave(dhud)


        Else
            'update total description of 812
            ndHud.Attributes.GetNamedItem("description").Value = "Total of Addendum"
            ndHud.Attributes.GetNamedItem("payee").Value = "800 Section"
            ndHud.Attributes.GetNamedItem("POCBy").Value = ""
            ndHud.Attributes.GetNamedItem("poc-amount").Value = IIf(dcheck + pocamt8 = 0, Nothing, dcheck + pocamt8)
            ndHud.Attributes.GetNamedItem("buyer-amount").Value = IIf(dbcheck + buyamt8 = 0, Nothing, dbcheck + buyamt8)
            ndHud.Attributes.GetNamedItem("seller-amount").Value = IIf(dsell + selamt8 = 0, Nothing, dsell + selamt8)
            ' The totals are written to the file before AddNode runs, so the reload below keeps
            ' them.
            dsave(dhud)

            ' icount is the value the loop left behind: the first missing line number from 813 to
            ' 817, or 818 when all five exist. 812's original entry is therefore placed right
            ' after the last contiguous addendum line.
            AddNode("line" & icount, "hud/L")
            dhud.Load(NEWSDV_FILE)
            NdHud2 = dhud.SelectSingleNode("//hud/L/line" & icount)
            NdHud2.Attributes.GetNamedItem("description").Value = desc8
            NdHud2.Attributes.GetNamedItem("payee").Value = payee8
            NdHud2.Attributes.GetNamedItem("POCBy").Value = pocby8
            ' Zero amounts are again written as Nothing, so the moved line shows no 0 where 812's
            ' amount parsed to 0.
            NdHud2.Attributes.GetNamedItem("poc-amount").Value = IIf(pocamt8 = 0, Nothing, pocamt8)
            NdHud2.Attributes.GetNamedItem("buyer-amount").Value = IIf(buyamt8 = 0, Nothing, buyamt8)
            NdHud2.Attributes.GetNamedItem("seller-amount").Value = IIf(selamt8 = 0, Nothing, selamt8)
        End If

        wait(25)
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        NewAttr = Nothing : cAttr = Nothing : cAttr2 = Nothing : ndHud = Nothing : NdHud2 = Nothing
        dhud = Nothing
        Exit Sub
errorsave:


    End Sub

    Public Sub Review900()
        ' In VB.NET, a single As clause gives every name in the list that type. All seven node
        ' variables are XmlNode, and all nine amounts are Double starting at 0.
        Dim ndHud, NdHud2, ndHud5, ndHud6, ndHud7, ndHud8, ndHud9 As XmlNode
        Dim dhud As XmlDocument, cAttr, cAttr2, cAttr3 As XmlAttribute
        Dim ica As Integer
        Dim buy05, poc05, sell05 As Double, buy06, poc06, sell06 As Double, buy07, poc07, sell07 As Double
        Dim desc5 As String = "", desc6 As String = "", desc7 As String = "", desc9 As String = "Total of Addendum"
        Dim payee5 As String = "", payee6 As String = "", payee7 As String = "", payee9 As String = "900 Section"
        Dim foc05 As String = "", foc07 As String = "", foc06 As String = "", gfe5 As String = "", gfe6 As String = "", gfe7 As String = ""
        Dim pocby5 As String = "", pocby6 As String = "", pocby7 As String = ""


        dhud = New XmlDocument
        On Error Resume Next
        dhud.Load(NEWSDV_FILE)

        'check where user has values for each line 

        ndHud = dhud.SelectSingleNode("//hud/L/line905")
        If Not IsNothing(ndHud) Then 'user could be changing payee
            desc5 = ndHud.Attributes.GetNamedItem("description").Value
            ' Only a non-empty description marks a line as filled. A line with amounts but no
            ' description is ignored and adds nothing to ica.
            If desc5 <> "" Then
                payee5 = ndHud.Attributes.GetNamedItem("payee").Value
                buy05 = ParseDbl(ndHud.Attributes.GetNamedItem("buyer-amount").Value)
                poc05 = ParseDbl(ndHud.Attributes.GetNamedItem("poc-amount").Value)
                sell05 = ParseDbl(ndHud.Attributes.GetNamedItem("seller-amount").Value)
                ica = ica + 1
                gfe5 = ndHud.Attributes.GetNamedItem("GFE").Value
                pocby5 = ndHud.Attributes.GetNamedItem("POCBy").Value
                ' POCBy is shortened on the line itself, but pocby5 keeps the text read before
                ' that. A later copy made from pocby5 therefore carries the "... POC" form.
                Select Case pocby5

                    Case "Buyer POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                    Case "Lender POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Lender"
                    Case "Other POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Other"
                    Case "Seller POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Seller"

                End Select

            End If
        End If
        ndHud6 = dhud.SelectSingleNode("//hud/L/line906")
        If Not IsNothing(ndHud6) Then 'user could be changing payee
            desc6 = ndHud6.Attributes.GetNamedItem("description").Value
            If desc6 <> "" Then
                payee6 = ndHud6.Attributes.GetNamedItem("payee").Value
                buy06 = ParseDbl(ndHud6.Attributes.GetNamedItem("buyer-amount").Value)
                poc06 = ParseDbl(ndHud6.Attributes.GetNamedItem("poc-amount").Value)
                sell06 = ParseDbl(ndHud6.Attributes.GetNamedItem("seller-amount").Value)
                ica = ica + 2
                gfe6 = ndHud6.Attributes.GetNamedItem("GFE").Value
                ' Only the exact value "GFE" triggers tagging. After it is rewritten to "(GFE
                ' 10)", a rerun no longer matches, so the O entry is not refreshed.
                If gfe6 = "GFE" Then

                    ndHud6.Attributes.GetNamedItem("GFE").Value = "(GFE 10)"
                    ndHud6.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud5 = dhud.SelectSingleNode("//hud/O/GFE906")
                    If IsNothing(ndHud5) Then
                        ' AddNode works on the file, so the edits so far are saved first and the
                        ' lines in hand are looked up again in the reloaded file.
                        dsave(dhud)
                        AddNode("GFE906", "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        ndHud = dhud.SelectSingleNode("//hud/L/line905")
                        ndHud6 = dhud.SelectSingleNode("//hud/L/line906")
                        ndHud5 = dhud.SelectSingleNode("//hud/O/GFE906")
                    End If
                    ' amountHUD is the buyer amount plus the POC amount, with the seller amount
                    ' left out. Buyer 80 and POC 20 give 100.
                    ndHud5.Attributes.GetNamedItem("amountHUD").Value = buy06 + poc06
                    ndHud5.Attributes.GetNamedItem("description").Value = desc6
                    ndHud5.Attributes.GetNamedItem("rollup").Value = "1"
                End If
                pocby6 = ndHud6.Attributes.GetNamedItem("POCBy").Value
                Select Case pocby6

                    Case "Buyer POC" : ndHud6.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                    Case "Lender POC" : ndHud6.Attributes.GetNamedItem("POCBy").Value = "Lender"
                    Case "Other POC" : ndHud6.Attributes.GetNamedItem("POCBy").Value = "Other"
                    Case "Seller POC" : ndHud6.Attributes.GetNamedItem("POCBy").Value = "Seller"

                End Select

            End If
        End If
        ndHud7 = dhud.SelectSingleNode("//hud/L/line907")
        If Not IsNothing(ndHud7) Then 'user could be changing payee
            desc7 = ndHud7.Attributes.GetNamedItem("description").Value
            If desc7 <> "" Then
                payee7 = ndHud7.Attributes.GetNamedItem("payee").Value
                buy07 = ParseDbl(ndHud7.Attributes.GetNamedItem("buyer-amount").Value)
                poc07 = ParseDbl(ndHud7.Attributes.GetNamedItem("poc-amount").Value)
                sell07 = ParseDbl(ndHud7.Attributes.GetNamedItem("seller-amount").Value)
                ica = ica + 3
                gfe7 = ndHud7.Attributes.GetNamedItem("GFE").Value
                If gfe7 = "GFE" Then

                    ndHud7.Attributes.GetNamedItem("GFE").Value = "(GFE 10)"
                    ndHud7.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud8 = dhud.SelectSingleNode("//hud/O/GFE907")
                    If IsNothing(ndHud8) Then
                        dsave(dhud)
                        AddNode("GFE907", "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        ndHud = dhud.SelectSingleNode("//hud/L/line905")
                        ndHud6 = dhud.SelectSingleNode("//hud/L/line906")
                        ndHud7 = dhud.SelectSingleNode("//hud/L/line907")
                        ndHud8 = dhud.SelectSingleNode("//hud/O/GFE907")
                    End If
                    ndHud8.Attributes.GetNamedItem("amountHUD").Value = buy07 + poc07
                    ndHud8.Attributes.GetNamedItem("description").Value = desc7
                    ndHud8.Attributes.GetNamedItem("rollup").Value = "1"
                End If
                pocby7 = ndHud7.Attributes.GetNamedItem("POCBy").Value
                Select Case pocby7

                    Case "Buyer POC" : ndHud7.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                    Case "Lender POC" : ndHud7.Attributes.GetNamedItem("POCBy").Value = "Lender"
                    Case "Other POC" : ndHud7.Attributes.GetNamedItem("POCBy").Value = "Other"
                    Case "Seller POC" : ndHud7.Attributes.GetNamedItem("POCBy").Value = "Seller"

                End Select

            End If
        End If

        ' Cases 0 and 1 change nothing: no lines are filled, or only 905 is, which is already the
        ' first slot.
        Select Case ica
            Case 0 'none
            Case 1 'is 5
            Case 2 'is 6
                ndHud.Attributes.GetNamedItem("description").Value = desc6
                ndHud.Attributes.GetNamedItem("payee").Value = payee6
                If poc06 > 0 Then
                    ndHud.Attributes.GetNamedItem("poc-amount").Value = poc06
                    ndHud.Attributes.GetNamedItem("POCBy").Value = pocby6

                End If
                ndHud.Attributes.GetNamedItem("buyer-amount").Value = buy06
                ndHud.Attributes.GetNamedItem("seller-amount").Value = sell06
                ndHud.Attributes.GetNamedItem("rollup").Value = "0"
                ndHud.Attributes.GetNamedItem("GFE").Value = ""
                If gfe6 = "GFE" Then

                    ndHud.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud.Attributes.GetNamedItem("GFE").Value = "(GFE 10)"
                    ndHud5 = dhud.SelectSingleNode("//hud/O/GFE906")
                    If IsNothing(ndHud5) Then
                        dsave(dhud)
                        AddNode("GFE906", "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        ndHud5 = dhud.SelectSingleNode("//hud/O/GFE906")
                    End If
                    ndHud5.Attributes.GetNamedItem("amountHUD").Value = buy06 + poc06
                    ndHud5.Attributes.GetNamedItem("description").Value = desc6
                    ndHud5.Attributes.GetNamedItem("rollup").Value = "1"
                End If

            Case 3 'is 7
                ' Copies 907's entry into 905 the same way case 2 does for 906. The O entry stays
                ' GFE907.
                ndHud.Attributes.GetNamedItem("description").Value = desc7
                ndHud.Attributes.GetNamedItem("payee").Value = payee7
                If poc07 > 0 Then
                    ndHud.Attributes.GetNamedItem("poc-amount").Value = poc07
                    ndHud.Attributes.GetNamedItem("POCBy").Value = pocby7

                End If
                ndHud.Attributes.GetNamedItem("buyer-amount").Value = buy07
                ndHud.Attributes.GetNamedItem("seller-amount").Value = sell07
                ndHud.Attributes.GetNamedItem("rollup").Value = "0"
                ndHud.Attributes.GetNamedItem("GFE").Value = ""
                If gfe7 = "GFE" Then

                    ndHud.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud.Attributes.GetNamedItem("GFE").Value = "(GFE 10)"
                    ndHud5 = dhud.SelectSingleNode("//hud/O/GFE907")

                    If IsNothing(ndHud5) Then
                        dsave(dhud)
                        AddNode("GFE907", "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        ndHud5 = dhud.SelectSingleNode("//hud/O/GFE907")
                    End If
                    ndHud5.Attributes.GetNamedItem("amountHUD").Value = buy07 + poc07
                    ndHud5.Attributes.GetNamedItem("description").Value = desc7
                    ndHud5.Attributes.GetNamedItem("rollup").Value = "1"
                End If

            Case 4 '5 and 6
                ' ica 4 is 1 + 3, meaning 905 and 907 are filled and 906 is empty. 905's own entry
                ' moves into 906, 905 becomes the total of 905 and 907, and 999 gets the total of
                ' all three, where 906 adds 0.
                ndHud6.Attributes.GetNamedItem("description").Value = desc5
                ndHud6.Attributes.GetNamedItem("payee").Value = payee5
                If poc05 > 0 Then
                    ndHud6.Attributes.GetNamedItem("poc-amount").Value = poc05
                    ndHud6.Attributes.GetNamedItem("POCBy").Value = pocby5

                End If
                ndHud6.Attributes.GetNamedItem("buyer-amount").Value = buy05
                ndHud6.Attributes.GetNamedItem("seller-amount").Value = sell05
                ndHud6.Attributes.GetNamedItem("rollup").Value = "0"
                ndHud6.Attributes.GetNamedItem("GFE").Value = ""
                If gfe5 = "GFE" Then

                    ndHud6.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud6.Attributes.GetNamedItem("GFE").Value = "(GFE 10)"
                    ndHud5 = dhud.SelectSingleNode("//hud/O/GFE905")
                    If IsNothing(ndHud5) Then
                        dsave(dhud)
                        AddNode("GFE905", "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        ndHud = dhud.SelectSingleNode("//hud/L/line905")
                        ndHud5 = dhud.SelectSingleNode("//hud/O/GFE905")
                    End If
                    ' The moved 905 entry is mirrored into hud/O/GFE905 with buyer plus POC as
                    ' amountHUD.
                    ndHud5.Attributes.GetNamedItem("amountHUD").Value = buy05 + poc05
                    ndHud5.Attributes.GetNamedItem("description").Value = desc5
                    ndHud5.Attributes.GetNamedItem("rollup").Value = "1"
                End If

                ndHud.Attributes.GetNamedItem("description").Value = "Total of Addendum"
                ndHud.Attributes.GetNamedItem("payee").Value = "900 Section"
                ' A zero POC total is written as an empty string, while buyer and seller totals
                ' are written even when 0. For example, poc05 25 and poc07 0 give "25".
                ndHud.Attributes.GetNamedItem("poc-amount").Value = IIf((poc05 + poc07) <> 0, poc05 + poc07, "")
                ndHud.Attributes.GetNamedItem("buyer-amount").Value = buy05 + buy07
                ndHud.Attributes.GetNamedItem("seller-amount").Value = sell05 + sell07
                ' line999 is selected, not created. If it is missing, each assignment on it fails
                ' and is skipped under Resume Next.
                ndHud9 = dhud.SelectSingleNode("//hud/L/line999")
                ndHud9.Attributes.GetNamedItem("description").Value = desc9
                ndHud9.Attributes.GetNamedItem("payee").Value = payee9
                ndHud9.Attributes.GetNamedItem("poc-amount").Value = IIf((poc05 + poc06 + poc07) <> 0, poc05 + poc06 + poc07, "")
                ndHud9.Attributes.GetNamedItem("buyer-amount").Value = buy05 + buy06 + buy07
                ndHud9.Attributes.GetNamedItem("seller-amount").Value = sell05 + sell06 + sell07

            Case 5 '6 and 7
                ndHud.Attributes.GetNamedItem("description").Value = "Total of Addendum"
                ndHud.Attributes.GetNamedItem("payee").Value = "900 Section"
                ndHud.Attributes.GetNamedItem("poc-amount").Value = IIf((poc06 + poc07) <> 0, poc06 + poc07, "")
                ndHud.Attributes.GetNamedItem("buyer-amount").Value = buy06 + buy07
                ndHud.Attributes.GetNamedItem("seller-amount").Value = sell06 + sell07
                ndHud9 = dhud.SelectSingleNode("//hud/L/line999")
                ndHud9.Attributes.GetNamedItem("description").Value = desc9
                ndHud9.Attributes.GetNamedItem("payee").Value = payee9
                ndHud9.Attributes.GetNamedItem("poc-amount").Value = IIf((poc05 + poc06 + poc07) <> 0, poc05 + poc06 + poc07, "")
                ndHud9.Attributes.GetNamedItem("buyer-amount").Value = buy05 + buy06 + buy07
                ndHud9.Attributes.GetNamedItem("seller-amount").Value = sell05 + sell06 + sell07

            Case 6 '5 6 and 7
                ' All three lines are filled. 905's own entry is copied to line908 before 905 is
                ' overwritten with the three-line total, so that entry is kept alongside 906 and
                ' 907. line908 must already exist.
                ndHud8 = dhud.SelectSingleNode("//hud/L/line908")
                ndHud8.Attributes.GetNamedItem("description").Value = desc5
                ndHud8.Attributes.GetNamedItem("payee").Value = payee5
                If poc05 > 0 Then
                    ndHud8.Attributes.GetNamedItem("poc-amount").Value = poc05
                    ndHud8.Attributes.GetNamedItem("POCBy").Value = pocby5

                End If
                ndHud8.Attributes.GetNamedItem("buyer-amount").Value = buy05
                ndHud8.Attributes.GetNamedItem("seller-amount").Value = sell05
                ndHud8.Attributes.GetNamedItem("rollup").Value = "0"
                ndHud8.Attributes.GetNamedItem("GFE").Value = ""
                If gfe5 = "GFE" Then

                    ndHud8.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud8.Attributes.GetNamedItem("GFE").Value = "(GFE 10)"
                    ndHud9 = dhud.SelectSingleNode("//hud/O/GFE905")
                    If IsNothing(ndHud9) Then
                        dsave(dhud)
                        AddNode("GFE905", "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        ndHud = dhud.SelectSingleNode("//hud/L/line905")
                        ndHud9 = dhud.SelectSingleNode("//hud/O/GFE905")
                    End If
                    ndHud9.Attributes.GetNamedItem("amountHUD").Value = buy05 + poc05
                    ndHud9.Attributes.GetNamedItem("description").Value = desc5
                    ndHud9.Attributes.GetNamedItem("rollup").Value = "1"
                End If

                ' Here 905 and 999 get identical totals. Buyer amounts of 10, 20 and 30 give 60 on
                ' both.
                ndHud.Attributes.GetNamedItem("description").Value = "Total of Addendum"
                ndHud.Attributes.GetNamedItem("payee").Value = "900 Section"
                ndHud.Attributes.GetNamedItem("poc-amount").Value = IIf((poc05 + poc06 + poc07) <> 0, poc05 + poc06 + poc07, "")
                ndHud.Attributes.GetNamedItem("buyer-amount").Value = buy05 + buy06 + buy07
                ndHud.Attributes.GetNamedItem("seller-amount").Value = sell05 + sell06 + sell07
                ndHud9 = dhud.SelectSingleNode("//hud/L/line999")
                ndHud9.Attributes.GetNamedItem("description").Value = desc9
                ndHud9.Attributes.GetNamedItem("payee").Value = payee9
                ndHud9.Attributes.GetNamedItem("poc-amount").Value = IIf((poc05 + poc06 + poc07) <> 0, poc05 + poc06 + poc07, "")
                ndHud9.Attributes.GetNamedItem("buyer-amount").Value = buy05 + buy06 + buy07
                ndHud9.Attributes.GetNamedItem("seller-amount").Value = sell05 + sell06 + sell07
        End Select


        wait(25)
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        dhud = Nothing : ndHud = Nothing : ndHud5 = Nothing : ndHud6 = Nothing : ndHud7 = Nothing : ndHud8 = Nothing
        ndHud9 = Nothing : cAttr = Nothing : cAttr2 = Nothing : cAttr3 = Nothing
        Exit Sub
errorsave:

    End Sub
    ''' <summary>
    ''' Deletes the hud/L children data11 and line11 when present. dhud is only used to test for
    ''' them, since the removals are done through RemoveNode. Resume Next skips any failing step
    ''' until the save.
    ''' </summary>
    Public Sub Review1100()
        Dim dhud As XmlDocument
        Dim cud As XmlNode
        Dim strpath As String = Nothing
        dhud = New XmlDocument
        On Error Resume Next

        dhud.Load(NEWSDV_FILE)
        cud = dhud.SelectSingleNode("//hud/L/data11")
        If Not IsNothing(cud) Then
            RemoveNode("L", "data11")
        End If
        cud = dhud.SelectSingleNode("//hud/L/line11")
        If Not IsNothing(cud) Then
            RemoveNode("L", "line11")
        End If
        ' RemoveNode saved its changes to the file, so the save below starts from the file.
        dhud.Load(NEWSDV_FILE)
        wait(25)
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        cud = Nothing : dhud = Nothing
        Exit Sub
errorsave:

    End Sub
    Public Sub Review1100b()
        Dim dhud As XmlDocument
        Dim ndHud, ndHud1101 As XmlNode, cnewAttr As XmlAttribute
        Dim strpath As String = Nothing
        Dim srct As String
        dhud = New XmlDocument
        Try

            dhud.Load(NEWSDV_FILE)

        Catch ex As Exception
            wait(1)
        End Try
        ndHud = dhud.SelectSingleNode("//hud/L/line1102")
        If Not IsNothing(ndHud) Then
            srct = ndHud.Attributes.GetNamedItem("payee").Value
            ' strpath is Nothing, and VB string comparison treats Nothing as "". This is therefore
            ' a non-empty test: an empty payee skips the block, and any text enters it.
            If srct <> strpath Then
                ndHud.Attributes.GetNamedItem("payee").Value = ""
                ndHud1101 = dhud.SelectSingleNode("//hud/H")
                ' The name placed in 1101 comes from hud/H settlement-agent, not from the cleared
                ' 1102 payee. Both hud/H and line1101 must exist here.
                srct = ndHud1101.Attributes.GetNamedItem("settlement-agent").Value
                'put name in 1101 payee
                ndHud = dhud.SelectSingleNode("//hud/L/line1101")
                If Not IsNothing(ndHud.Attributes.GetNamedItem("settlement-fee-payee")) Then
                    ndHud.Attributes.GetNamedItem("settlement-fee-payee").Value = srct

                Else
                    cnewAttr = dhud.CreateAttribute("settlement-fee-payee")
                    cnewAttr.Value = srct
                    ndHud.Attributes.Append(cnewAttr)

                End If

            End If
        End If
        wait(25)
        ' This Save has no handler, so a write failure propagates to the caller.
        dhud.Save(NEWSDV_FILE)

        ndHud1101 = Nothing : ndHud = Nothing : dhud = Nothing

    End Sub
    ''' <summary>
    ''' When line1101's PrintDetail is exactly "Yes", each line from 1109 to 1131 whose description
    ''' contains "**" has every "**" removed and gets progfill set to "1".
    ''' </summary>
    Public Sub Review1100c()
        Dim dhud As XmlDocument
        Dim ndHud, ndHud1101 As XmlNode, cnewAttr As XmlAttribute
        Dim strpath As String = Nothing, strfill As String = Nothing
        Dim iA As Integer, dsr As String
        dhud = New XmlDocument
        Try

            dhud.Load(NEWSDV_FILE)

        Catch ex As Exception
            wait(1)
        End Try
        ' line1101 must exist, because its attributes are read without a Nothing check.
        ndHud = dhud.SelectSingleNode("//hud/L/line1101")
        If Not IsNothing(ndHud.Attributes.GetNamedItem("PrintDetail")) Then
            strfill = ndHud.Attributes.GetNamedItem("PrintDetail").Value
            If strfill = "Yes" Then

                'find 1100s marked with ** and flag them as program filled
                For iA = 1109 To 1131
                    ndHud = dhud.SelectSingleNode("//hud/L/line" & iA)
                    If Not IsNothing(ndHud) Then
                        dsr = ndHud.Attributes.GetNamedItem("description").Value
                        ' Stripping the marker means a rerun finds no "**" and leaves the line
                        ' untouched.
                        If InStr(dsr, "**") > 0 Then

                            dsr = Replace(dsr, "**", "")
                            ndHud.Attributes.GetNamedItem("description").Value = dsr
                            cnewAttr = dhud.CreateAttribute("progfill")
                            cnewAttr.Value = 1
                            ' XmlAttributeCollection.Append replaces an existing attribute with
                            ' the same name, so a line never ends up with two progfill attributes.
                            ndHud.Attributes.Append(cnewAttr)
                        End If

                    End If
                Next
            End If
        End If
        wait(25)
        dhud.Save(NEWSDV_FILE)

        ndHud1101 = Nothing : ndHud = Nothing : dhud = Nothing

    End Sub

    Public Sub Review1200()
        Dim ndHud, NewHud As XmlNode
        Dim dhud As XmlDocument, NewAttr, cAttr, cAttr2 As XmlAttribute
        Dim icount As Integer, dcheck As Double, dcheck2 As Double, cakstr, caystr, caxstr As String


        dhud = New XmlDocument

        dhud.Load(NEWSDV_FILE)
        For icount = 1206 To 1208
            ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)
            If Not IsNothing(ndHud) Then
                NewAttr = ndHud.Attributes.GetNamedItem("include-amount")

                If Not IsNothing(NewAttr) Then
                    cakstr = ndHud.Attributes.GetNamedItem("description").Value
                    caystr = ndHud.Attributes.GetNamedItem("payee").Value
                    ndHud.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud.Attributes.GetNamedItem("GFE").Value = "Rollup to 1201"

                    dcheck = ParseDbl(NewAttr.Value)
                    'now find this line in 02 section and add amount
                    NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                    If IsNothing(NewHud) Then
                        ' AddNode works on the file, so the edits so far are saved first.
                        dsave(dhud)
                        AddNode("GFE" & icount, "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)

                    End If
                    NewHud.Attributes.GetNamedItem("B2-amountHUD").Value = dcheck
                    NewHud.Attributes.GetNamedItem("B2-description").Value = cakstr
                    NewHud.Attributes.GetNamedItem("rollup").Value = "1"

                End If
            End If
        Next
        NewAttr = Nothing

        For icount = 1209 To 1210
            ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)
            If Not IsNothing(ndHud) Then
                NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                If IsNothing(NewHud) Then
                    ' AddNode works on the file, so the edits so far are saved first and the line
                    ' is looked up again in the reloaded file.
                    dsave(dhud)
                    AddNode("GFE" & icount, "hud/O")
                    dhud.Load(NEWSDV_FILE)
                    NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                    ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)

                End If
                NewAttr = ndHud.Attributes.GetNamedItem("include-amount")
                cAttr = ndHud.Attributes.GetNamedItem("buyer-amount")
                If Not IsNothing(NewAttr) Then
                    cakstr = ndHud.Attributes.GetNamedItem("description").Value
                    caystr = ndHud.Attributes.GetNamedItem("payee").Value
                    ndHud.Attributes.GetNamedItem("rollup").Value = "1"
                    ndHud.Attributes.GetNamedItem("GFE").Value = "Rollup to 1201"

                    dcheck = ParseDbl(NewAttr.Value)
                    NewHud.Attributes.GetNamedItem("B2-amountHUD").Value = dcheck
                    NewHud.Attributes.GetNamedItem("B2-description").Value = cakstr
                    NewHud.Attributes.GetNamedItem("rollup").Value = "1"
                    dcheck2 = 0

                ElseIf Not IsNothing(cAttr) Then
                    ' Without include-amount but with buyer-amount, dcheck is zeroed, so the Buyer
                    ' POC branch below writes nothing.
                    dcheck = 0
                End If
                ' now find this line in 02 section and add amount(if pocby=buyer)
                caxstr = ndHud.Attributes.GetNamedItem("POCBy").Value
                Select Case caxstr
                    Case "Buyer POC"
                        ndHud.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                        ' The target is amountHUD, not the B2 field, and it gets include plus POC:
                        ' include 300 and POC 45 give 345. This needs a positive dcheck, which the
                        ' include-amount branch above supplies.
                        If dcheck > 0 Then
                            cAttr2 = ndHud.Attributes.GetNamedItem("poc-amount")
                            If Not IsNothing(cAttr2) Then
                                dcheck2 = ParseDbl(cAttr2.Value)
                                NewHud.Attributes.GetNamedItem("amountHUD").Value = dcheck + dcheck2

                            End If
                        End If

                    Case "Lender POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Lender"
                    Case "Other POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Other"
                    Case "Seller POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Seller"
                End Select

            End If
        Next
        wait(25)
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        NewAttr = Nothing : cAttr = Nothing : cAttr2 = Nothing : ndHud = Nothing : NewHud = Nothing
        dhud = Nothing
        Exit Sub
errorsave:


    End Sub

    Public Sub Review1300()
        Dim ndHud, NewHud As XmlNode
        Dim dhud As XmlDocument, NewAttr, cAttr, cAttr2, cAttr3 As XmlAttribute
        Dim icount As Integer, dcheck As Double, dcheck2 As Double, cakstr, caystr, caxstr As String


        dhud = New XmlDocument

        dhud.Load(NEWSDV_FILE)
        For icount = 1302 To 1307
            ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)
            If Not IsNothing(ndHud) Then
                cAttr2 = ndHud.Attributes.GetNamedItem("include-amount")

                If Not IsNothing(cAttr2) Then
                    cakstr = ndHud.Attributes.GetNamedItem("description").Value
                    caystr = ndHud.Attributes.GetNamedItem("payee").Value
                    ndHud.Attributes.GetNamedItem("rollup").Value = "2"
                    ndHud.Attributes.GetNamedItem("GFE").Value = "No Cap"
                    dcheck = ParseDbl(cAttr2.Value)
                    'now find this line in 02 section and add amount
                    NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                    If IsNothing(NewHud) Then
                        ' AddNode works on the file, so the edits so far are saved first.
                        dsave(dhud)
                        AddNode("GFE" & icount, "hud/O")
                        dhud.Load(NEWSDV_FILE)
                        NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)

                    End If
                    ' The O node, found or created, must carry B3-amountHUD, B3-description and
                    ' rollup, since they are set without checks.
                    NewHud.Attributes.GetNamedItem("B3-amountHUD").Value = dcheck
                    NewHud.Attributes.GetNamedItem("B3-description").Value = cakstr
                    NewHud.Attributes.GetNamedItem("rollup").Value = "2"

                End If
            End If
        Next

        For icount = 1308 To 1311
            ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)
            If Not IsNothing(ndHud) Then
                NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                If IsNothing(NewHud) Then
                    ' AddNode works on the file, so the edits so far are saved first and the line
                    ' is looked up again in the reloaded file.
                    dsave(dhud)
                    AddNode("GFE" & icount, "hud/O")
                    dhud.Load(NEWSDV_FILE)
                    NewHud = dhud.SelectSingleNode("//hud/O/GFE" & icount)
                    ndHud = dhud.SelectSingleNode("//hud/L/line" & icount)
                End If
                cAttr2 = ndHud.Attributes.GetNamedItem("include-amount")
                cAttr = ndHud.Attributes.GetNamedItem("buyer-amount")
                If Not IsNothing(cAttr2) Then
                    cakstr = ndHud.Attributes.GetNamedItem("description").Value
                    caystr = ndHud.Attributes.GetNamedItem("payee").Value
                    ndHud.Attributes.GetNamedItem("rollup").Value = "2"
                    ndHud.Attributes.GetNamedItem("GFE").Value = "No Cap"

                    dcheck = ParseDbl(cAttr2.Value)
                    NewHud.Attributes.GetNamedItem("B3-amountHUD").Value = dcheck
                    NewHud.Attributes.GetNamedItem("B3-description").Value = cakstr
                    NewHud.Attributes.GetNamedItem("rollup").Value = "2"
                    dcheck2 = 0

                ElseIf Not IsNothing(cAttr) Then
                    dcheck = 0
                End If

                ' A missing POCBy is added empty so that later reads find it. caxstr is then "",
                ' which matches no case.
                If IsNothing(ndHud.Attributes.GetNamedItem("POCBy")) Then
                    cAttr3 = dhud.CreateAttribute("POCBy")
                    ndHud.Attributes.Append(cAttr3)
                    caxstr = ""
                Else
                    caxstr = ndHud.Attributes.GetNamedItem("POCBy").Value
                End If
                ' now find this line in 02 section and add amount(if pocby=buyer)

                Select Case caxstr
                    Case "Buyer POC"
                        ndHud.Attributes.GetNamedItem("POCBy").Value = "Buyer"
                        If dcheck > 0 Then
                            cAttr3 = ndHud.Attributes.GetNamedItem("poc-amount")
                            If Not IsNothing(cAttr3) Then

                                dcheck2 = ParseDbl(cAttr3.Value)

                                ' The include amount written above is overwritten with include
                                ' plus POC. Include 500 and POC 75 leave B3-amountHUD at 575.
                                NewHud.Attributes.GetNamedItem("B3-amountHUD").Value = dcheck + dcheck2

                            End If
                        End If

                    Case "Lender POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Lender"
                    Case "Other POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Other"
                    Case "Seller POC" : ndHud.Attributes.GetNamedItem("POCBy").Value = "Seller"
                End Select

            End If
        Next
        wait(25)
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        NewAttr = Nothing : cAttr = Nothing : cAttr2 = Nothing : ndHud = Nothing : NewHud = Nothing
        dhud = Nothing
        Exit Sub
errorsave:


    End Sub

    ''' <summary>
    ''' Removes hud/O nodes whose GFE1001 attribute repeats an earlier node's value, keeping the
    ''' first one in document order. It then makes sure the nodes GFE21302 through GFE21311 exist
    ''' under hud/O. Resume Next covers every step before the save.
    ''' </summary>
    Public Sub ReviewGFE()
        Dim dhud As XmlDocument, brep As Boolean, ndHud As XmlNode

        dhud = New XmlDocument
        brep = False
        On Error Resume Next
        dhud.Load(NEWSDV_FILE)

        ' remove duplicate GFE1001s
        Dim Tab As New Hashtable
        Dim AnArray As New ArrayList
        Dim SomeNodes As Xml.XmlElement

        ' For Each casts each selected node to XmlElement. The Hashtable maps each GFE1001 value
        ' to the first node that had it, and later nodes with the same value are only collected.
        For Each SomeNodes In dhud.SelectNodes("//hud/O")
            Dim AValue As String = SomeNodes.GetAttribute("GFE1001")
            If Tab.ContainsKey(AValue) Then
                AnArray.Add(SomeNodes)
                brep = True
            Else
                Tab.Add(AValue, SomeNodes)
            End If
        Next

        Dim AlonceMore As Xml.XmlElement
        ' Removal waits until the scan ends, so the node list being walked is not altered
        ' mid-loop. Each duplicate is detached through its own parent.
        For Each AlonceMore In AnArray
            AlonceMore.ParentNode.RemoveChild(AlonceMore)
        Next

        ' AddNode works on the file, so the removals are written out first and the document is
        ' reloaded afterwards, or the save below would drop the added nodes.
        dsave(dhud)
        For Icount As Integer = 1302 To 1311
            ' The name joins "GFE2" and the number, so 1302 yields GFE21302. dhud is not reloaded
            ' inside the loop, so the test only sees nodes that existed before the loop; each
            ' number is added at most once.
            ndHud = dhud.SelectSingleNode("//hud/O/GFE2" & Icount)
            If IsNothing(ndHud) Then
                AddNode("GFE2" & Icount, "hud/O")
            End If
        Next
        dhud.Load(NEWSDV_FILE)

        wait(25)
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        ndHud = Nothing : dhud = Nothing
        Exit Sub
errorsave:


    End Sub

    ''' <summary>
    ''' Copies payoff details on hud/Z/documents/fields from source attributes with lowercase or
    ''' underscore names into their capitalised counterparts. When Z lacks a source, the same name
    ''' is looked up on hud/documents/fields. Payoff-one targets are filled only while empty, and
    ''' payoff-two targets are overwritten whenever the source has text. If the Z fields node is
    ''' missing, nothing changes, but the file is still saved.
    ''' </summary>
    Public Sub ReviewPayoffs()
        Dim dhud As XmlDocument, brep As Boolean
        Dim ndHud, ndHudx, ndHud8 As XmlNode, newStr As String
        dhud = New XmlDocument
        brep = False
        dhud.Load(NEWSDV_FILE)


        ndHud = dhud.SelectSingleNode("//hud/Z/documents/fields")
        ' ndHudx is only ever a source; every write goes to ndHud.
        ndHudx = dhud.SelectSingleNode("//hud/documents/fields")
        If Not IsNothing(ndHud) Then

            ' Source order for the first mortgagors field is mortgagors_of_record_payoff_one on Z,
            ' then mortgagors_of_record on Z, then those two names on hud/documents/fields. Only
            ' the first one that exists is used, even when its value is empty.
            If Not IsNothing(ndHud.Attributes.GetNamedItem("mortgagors_of_record_payoff_one")) Then
                newStr = ndHud.Attributes.GetNamedItem("mortgagors_of_record_payoff_one").Value
                ' newStr <> Nothing and Value = Nothing use VB string comparison, where Nothing
                ' equals "". They therefore test for a non-empty source and an empty target.
                If newStr <> Nothing Then
                    ' The target attribute must already exist on Z. Reading .Value on a missing
                    ' one throws, and no handler is active before the save.
                    If ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = Nothing Then
                        ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = newStr
                        brep = True
                    End If
                End If
            ElseIf Not IsNothing(ndHud.Attributes.GetNamedItem("mortgagors_of_record")) Then
                newStr = ndHud.Attributes.GetNamedItem("mortgagors_of_record").Value
                If newStr <> Nothing Then
                    If ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = Nothing Then
                        ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = newStr
                        brep = True
                    End If
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("mortgagors_of_record_payoff_one")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("mortgagors_of_record_payoff_one").Value

                    If newStr <> Nothing Then
                        If ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = Nothing Then
                            ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = newStr
                            brep = True
                        End If
                    End If
                ElseIf Not IsNothing(ndHudx.Attributes.GetNamedItem("mortgagors_of_record")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("mortgagors_of_record").Value
                    If newStr <> Nothing Then
                        If ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = Nothing Then
                            ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-One").Value = newStr
                            brep = True
                        End If
                    End If
                End If
            End If 'one

            ' Date, county, book and page follow the same fill-if-empty rule, each with a single
            ' source name: Z first, then hud/documents/fields.
            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-one-original-mortgage-date")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-one-original-mortgage-date").Value
                If newStr <> Nothing Then
                    If ndHud.Attributes.GetNamedItem("Payoff-One-Original-Mortgage-Date").Value = Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-One-Original-Mortgage-Date").Value = newStr
                        brep = True
                    End If
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-one-original-mortgage-date")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-one-original-mortgage-date").Value
                    If newStr <> Nothing Then
                        If ndHud.Attributes.GetNamedItem("Payoff-One-Original-Mortgage-Date").Value = Nothing Then
                            ndHud.Attributes.GetNamedItem("Payoff-One-Original-Mortgage-Date").Value = newStr
                            brep = True
                        End If
                    End If
                End If
            End If

            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-one-county")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-one-county").Value
                If newStr <> Nothing Then
                    If ndHud.Attributes.GetNamedItem("Payoff-One-County").Value = Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-One-County").Value = newStr
                        brep = True
                    End If
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-one-county")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-one-county").Value
                    If newStr <> Nothing Then
                        If ndHud.Attributes.GetNamedItem("Payoff-One-County").Value = Nothing Then
                            ndHud.Attributes.GetNamedItem("Payoff-One-County").Value = newStr
                            brep = True
                        End If
                    End If
                End If
            End If
            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-one-book")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-one-book").Value
                If newStr <> Nothing Then
                    If ndHud.Attributes.GetNamedItem("Payoff-One-Book").Value = Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-One-Book").Value = newStr
                        brep = True
                    End If
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-one-book")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-one-book").Value
                    If newStr <> Nothing Then
                        If ndHud.Attributes.GetNamedItem("Payoff-One-Book").Value = Nothing Then
                            ndHud.Attributes.GetNamedItem("Payoff-One-Book").Value = newStr
                            brep = True
                        End If
                    End If
                End If
            End If
            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-one-page")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-one-page").Value
                If newStr <> Nothing Then
                    If ndHud.Attributes.GetNamedItem("Payoff-One-Page").Value = Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-One-Page").Value = newStr
                        brep = True
                    End If
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-one-page")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-one-page").Value
                    If newStr <> Nothing Then
                        If ndHud.Attributes.GetNamedItem("Payoff-One-Page").Value = Nothing Then
                            ndHud.Attributes.GetNamedItem("Payoff-One-Page").Value = newStr
                            brep = True
                        End If
                    End If
                End If
            End If
            ' now mortgagees
            If Not IsNothing(ndHud.Attributes.GetNamedItem("mortgagors_of_record_payoff_two")) Then
                newStr = ndHud.Attributes.GetNamedItem("mortgagors_of_record_payoff_two").Value
                If newStr <> Nothing Then
                    ' From here on, the payoff-two targets are written without the empty-target
                    ' test, so any non-empty source replaces an existing value.
                    ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-Two").Value = newStr
                    brep = True
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("mortgagors_of_record_payoff_two")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("mortgagors_of_record_payoff_two").Value
                    If newStr <> Nothing Then
                        ndHud.Attributes.GetNamedItem("Mortgagors-of-record-Payoff-Two").Value = newStr
                        brep = True
                    End If
                End If
            End If

            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-two-original-mortgage-date")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-two-original-mortgage-date").Value
                If newStr <> Nothing Then
                    ndHud.Attributes.GetNamedItem("Payoff-Two-Original-Mortgage-Date").Value = newStr
                    brep = True
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-two-original-mortgage-date")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-two-original-mortgage-date").Value
                    If newStr <> Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-Two-Original-Mortgage-Date").Value = newStr
                        brep = True
                    End If
                End If
            End If

            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-two-county")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-two-county").Value
                If newStr <> Nothing Then
                    ndHud.Attributes.GetNamedItem("Payoff-Two-County").Value = newStr
                    brep = True
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-two-county")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-two-county").Value
                    If newStr <> Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-Two-County").Value = newStr
                        brep = True
                    End If
                End If
            End If
            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-two-book")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-two-book").Value
                If newStr <> Nothing Then
                    ndHud.Attributes.GetNamedItem("Payoff-Two-Book").Value = newStr
                    brep = True
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-two-book")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-two-book").Value
                    If newStr <> Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-Two-Book").Value = newStr
                        brep = True
                    End If
                End If
            End If
            If Not IsNothing(ndHud.Attributes.GetNamedItem("payoff-two-page")) Then
                newStr = ndHud.Attributes.GetNamedItem("payoff-two-page").Value
                If newStr <> Nothing Then
                    ndHud.Attributes.GetNamedItem("Payoff-Two-Page").Value = newStr
                    brep = True
                End If
            ElseIf Not IsNothing(ndHudx) Then
                If Not IsNothing(ndHudx.Attributes.GetNamedItem("payoff-two-page")) Then
                    newStr = ndHudx.Attributes.GetNamedItem("payoff-two-page").Value
                    If newStr <> Nothing Then
                        ndHud.Attributes.GetNamedItem("Payoff-Two-Page").Value = newStr
                        brep = True
                    End If
                End If
            End If
        End If
        wait(25)
        ' A failed Save ends the sub quietly, but earlier errors, such as a missing target
        ' attribute, reach the caller.
        On Error GoTo errorsave
        dhud.Save(NEWSDV_FILE)


        ndHud8 = Nothing : dhud = Nothing : ndHud = Nothing : ndHudx = Nothing
        Exit Sub
errorsave:

    End Sub


End Module
