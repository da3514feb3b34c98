' Collects the controls of a form into the shared FoundControls list and passes each element that
' holds children or items to ReO22JyAwxkEXG. A call does nothing when forceRefresh is False and
' both the value from eu72JLcz0sEtacUMgYi and the form handle match those stored by the last
' rebuild. A rebuild walks the form's Controls collection, then four further collections read from
' the form by late-bound property name, adding each element once. Every element then runs the same
' nine probes, each in its own Try, so a member that is absent or fails only skips that probe.
' FoundControls, NJ6yAIq9TW and LastFormHandle are module state kept between calls. With Option
' Compare Text, every string comparison with = or <> in this module ignores case.
Option Compare Text

Partial Module General

    ''' <summary>
    ''' Rebuilds FoundControls from frm and the collections reachable from it, and hands each
    ''' control with non-empty children or items to ReO22JyAwxkEXG. With forceRefresh left at
    ''' its default of True, every call rebuilds.
    ''' </summary>
    Friend Sub CollectControls(ByRef frm As System.Windows.Forms.Form, Optional forceRefresh As Boolean = True)
        ' container is typed Object so that container.Controls and the CallByName lookups bind at
        ' run time, which lets the same code probe members whatever the runtime type.
        Dim container As Object, refreshNeeded As Boolean
        Dim ctl As Object

        container = frm
        ' Or does not short-circuit, so eu72JLcz0sEtacUMgYi(frm) runs even when forceRefresh is
        ' True. For example, with forceRefresh False, the same handle and an unchanged value, all
        ' three terms are False and the sub exits with the old list still in place.
        refreshNeeded = NJ6yAIq9TW <> eu72JLcz0sEtacUMgYi(frm) Or forceRefresh Or Not (LastFormHandle.ToInt32() = frm.Handle.ToInt32())
        If Not refreshNeeded Then Exit Sub
        ' The list is replaced, not cleared, so any earlier reference to the old ArrayList keeps
        ' its old contents. The cache values are stored before the walk starts, so a rebuild that
        ' stops early still counts as current on the next non-forced call.
        FoundControls = New ArrayList
        NJ6yAIq9TW = eu72JLcz0sEtacUMgYi(frm)
        LastFormHandle = frm.Handle

        ' The outer Try is a last guard, because each pass below already catches its own failures.
        Try
            Try
                ' The first pass adds elements without a duplicate check, since FoundControls was
                ' just emptied and this is the first source read.
                For Each ctl In container.Controls
                    FoundControls.Add(ctl)
                    Try
                        ' Late-bound access: an element without a Controls member throws, and the
                        ' empty Catch moves on to the next probe.
                        If ctl.Controls.Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' This three-level chain reads a property from a nested collection and
                        ' compares that value itself with 0, with no .Count, so the final member
                        ' must give a number.
                        If CallByName(CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' These two steps go one level less deep than the chain above and test the
                        ' collection's Count.
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' This probe and the five after it follow one pattern: for each of three
                        ' property names, test that collection's Count, then test the numbered
                        ' value read from it by the lookup at 1550.
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' This is the only probe that reads the 1550 value through the 1520
                        ' collection directly, not through the 1482 one.
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' The collection from lookup 41094 is also walked as its own pass further
                        ' down, so its elements can be reached from both places.
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' An element can satisfy several probes, and each one that matches calls
                        ' ReO22JyAwxkEXG again for the same element.
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            ' The second pass walks the collection read from the form with lookup 1482. If the
            ' form lacks that member, CallByName throws and this whole pass is skipped, while the
            ' passes after it still run.
            Try
                For Each ctl In CallByName(container, PrVJwGc1g275CfQs7AZ(1482), CallType.Get)
                    ' IndexOf uses Equals and scans the list in order, so each add costs time in
                    ' line with the list size. An element already added by the first pass is not
                    ' added again, but all of its probes still run, so it can reach ReO22JyAwxkEXG
                    ' a second time.
                    If Not FoundControls.IndexOf(ctl) > -1 Then FoundControls.Add(ctl)
                    Try
                        ' The nine probes in this pass match those of the first pass, so an
                        ' element found through any source gets the same checks.
                        If ctl.Controls.Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            ' The third pass reads lookup 1520 from the form itself, and the probes also use that
            ' lookup one level down on each element.
            Try
                For Each ctl In CallByName(container, PrVJwGc1g275CfQs7AZ(1520), CallType.Get)
                    ' The same duplicate check keeps an element that is reachable from more than
                    ' one source listed only once.
                    If Not FoundControls.IndexOf(ctl) > -1 Then FoundControls.Add(ctl)
                    Try
                        If ctl.Controls.Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            Try
                ' The fourth pass walks the collection read with lookup 41094, and skips itself
                ' with no error raised if the form has no such member.
                For Each ctl In CallByName(container, PrVJwGc1g275CfQs7AZ(41094), CallType.Get)
                    ' Elements already added by any earlier pass are left out, so the list keeps
                    ' the order in which each element was first found.
                    If Not FoundControls.IndexOf(ctl) > -1 Then FoundControls.Add(ctl)
                    Try
                        If ctl.Controls.Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try

            Try
                ' The last pass walks the collection read with lookup 1534. Because the passes run
                ' in a fixed order, elements from this source come last in FoundControls unless an
                ' earlier source already added them.
                For Each ctl In CallByName(container, PrVJwGc1g275CfQs7AZ(1534), CallType.Get)
                    If Not FoundControls.IndexOf(ctl) > -1 Then FoundControls.Add(ctl)
                    Try
                        ' An exception inside ReO22JyAwxkEXG is caught by the same Catch as a
                        ' missing member, so this probe stops and the next one still runs.
                        If ctl.Controls.Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1482), CallType.Get), PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1520), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(41094), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        If CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get).Count <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                    Try
                        ' The final probe reads the 1550 value through the 1534 collection, the
                        ' same pattern as the other lookups. A failure here ends only this
                        ' element's checks, and the loop moves on to the next element.
                        If CallByName(CallByName(ctl, PrVJwGc1g275CfQs7AZ(1534), CallType.Get), PrVJwGc1g275CfQs7AZ(1550), CallType.Get) <> 0 Then ReO22JyAwxkEXG(ctl)
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

End Module
