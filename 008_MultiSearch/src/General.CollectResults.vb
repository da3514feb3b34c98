' Walks a late-bound search result object and feeds its records into the shared InProcess list and
' into AddResult. Five collections are read in a fixed order: Contacts, Companies, Groups,
' Opportunities and Activities. Each record is put in InProcess before its child collections are
' probed. Each probe reads Count or Length on one child collection and calls AddResult with the
' record when that value is above zero, so one record can reach AddResult several times. Every
' probe and every collection loop has its own empty Catch, so missing members or failing reads are
' skipped silently and the later steps still run.
Option Compare Text

Partial Public Module General

    ''' <summary>
    ''' Takes results as Object, so every member access is resolved at run time. The argument needs
    ''' no particular type, only whichever of the five collection members it actually exposes.
    ''' </summary>
    Friend Sub CollectResults(results As Object)
        ' Shared by all five loops; as an Object its child-collection members are also resolved at
        ' run time.
        Dim item As Object

        ' This outer Try covers the whole Contacts loop. If results has no Contacts member or
        ' enumeration throws, the loop stops there, records already handled stay in InProcess, and
        ' the Companies loop still runs.
        Try
            For Each item In results.Contacts
                ' Contacts records are appended without the presence check used by the other four
                ' loops, so they are added even if InProcess already holds them.
                InProcess.Add(item)
                ' Nine probes follow, each in its own Try. For most child collections both Count
                ' and Length are tried, since a record may expose only one of them; the missing
                ' one throws and is ignored. For example, a record whose Contacts.Count is 2 and
                ' whose Groups.Count is 0 reaches AddResult once, from the Contacts probe.
                Try
                    If item.Contacts.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    ' Companies is probed by Length before Count, the reverse of the other pairs.
                    ' If both members exist and are positive, AddResult is called twice for this
                    ' record.
                    If item.Companies.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Length > 0 Then AddResult(item)
                Catch
                End Try
            Next
        Catch
        End Try

        ' Same probes as the Contacts loop. From here on a record goes into InProcess only when
        ' IndexOf reports no existing entry, so a record registered by an earlier loop is not
        ' appended again, though its probes still run.
        Try
            For Each item In results.Companies
                If Not InProcess.IndexOf(item) > -1 Then InProcess.Add(item)
                Try
                    If item.Contacts.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Length > 0 Then AddResult(item)
                Catch
                End Try
            Next
        Catch
        End Try

        ' Groups records go through the same check-then-probe steps. A failure while enumerating
        ' Groups ends only this loop.
        Try
            For Each item In results.Groups
                If Not InProcess.IndexOf(item) > -1 Then InProcess.Add(item)
                Try
                    If item.Contacts.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Length > 0 Then AddResult(item)
                Catch
                End Try
            Next
        Catch
        End Try

        ' Opportunities follow the same pattern, with its own outer Try so the Activities loop
        ' still runs after a failure here.
        Try
            For Each item In results.Opportunities
                If Not InProcess.IndexOf(item) > -1 Then InProcess.Add(item)
                Try
                    If item.Contacts.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Length > 0 Then AddResult(item)
                Catch
                End Try
            Next
        Catch
        End Try

        ' Activities is the last collection read. The sub returns nothing; its only effects are
        ' the entries added to InProcess and the calls made to AddResult.
        Try
            For Each item In results.Activities
                If Not InProcess.IndexOf(item) > -1 Then InProcess.Add(item)
                Try
                    If item.Contacts.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Companies.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Groups.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Opportunities.Length > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Count > 0 Then AddResult(item)
                Catch
                End Try
                Try
                    If item.Activities.Length > 0 Then AddResult(item)
                Catch
                End Try
            Next
        Catch
        End Try

    End Sub

End Module
