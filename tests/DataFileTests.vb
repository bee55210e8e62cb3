''' <summary>
''' The shipped data files through ExperimenterEntities, with a connection string of
''' Application.ConnectionString's form. The files come from the program's output.
''' </summary>
Public Class DataFileTests
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(DataFileTests).Assembly.Location)

    ''' <summary>
    ''' Entity Framework lists every type of the program's assembly, its WPF views included, and Mono
    ''' has no WPF. The WPF reference assemblies copied beside the tests (wpf/) stand in for it while
    ''' the types are listed: Mono refuses an assembly marked as a reference assembly, so the mark's
    ''' name is changed in the loaded copy. No WPF code runs; on Windows the real WPF loads and this
    ''' is never asked.
    ''' </summary>
    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, args)
                Dim file = Path.Combine(Folder, "wpf", New Reflection.AssemblyName(args.Name).Name & ".dll")
                If Not IO.File.Exists(file) Then Return Nothing
                Dim bytes = IO.File.ReadAllBytes(file)
                Dim latin1 = Text.Encoding.GetEncoding(28591)
                Dim mark = latin1.GetString(bytes).IndexOf("ReferenceAssemblyAttribute" & vbNullChar, StringComparison.Ordinal)
                If mark >= 0 Then bytes(mark) = AscW("X"c)
                Return Reflection.Assembly.Load(bytes)
            End Function
    End Sub

    Private Shared Function ConnectionString(file As String) As String
        Return "metadata=res://*/ExperimenterModel.csdl|res://*/ExperimenterModel.ssdl|res://*/ExperimenterModel.msl;provider=System.Data.SQLite;provider connection string='data source=" & """" & file & """" & ";'"
    End Function

    <Fact>
    Public Sub DemoFileReadsBack()
        Using ctx As New ExperimenterEntities(ConnectionString(Path.Combine(Folder, "Sample Data", "Demo File.epr")))
            Assert.Equal({"Loyalty Card", "Radio Advert", "Window Display"}, ctx.Events.Select(Function(e) e.EventName).OrderBy(Function(n) n).ToArray())
            Assert.Equal(2, ctx.Events.Single(Function(e) e.EventName = "Window Display").Event_Instances.Count)
            Assert.True(ctx.Events.Single(Function(e) e.EventName = "Loyalty Card").Event_Instances.Single().isPerpetual)

            Dim sales = ctx.Outcomes.Single(Function(o) o.OutcomeName = "Sales")
            Assert.Equal(91, sales.Outcome_Data.Count)
            Assert.Equal("590", sales.Outcome_Data.Single(Function(d) d.OutcomeDate = New Date(2024, 1, 1)).OutcomeValue)
            Assert.Equal(91, ctx.Outcomes.Single(Function(o) o.OutcomeName = "Footfall").Outcome_Data.Count)

            Dim prediction = ctx.Predictions.Single()
            Assert.Equal("Sales", prediction.Outcome.OutcomeName)
            Assert.Equal({"Loyalty Card", "Window Display"}, prediction.Prediction_Events.Select(Function(p) p.Event.EventName).OrderBy(Function(n) n).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BlankFileTakesAnExperimentAndLetsItGo()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".epr")
        IO.File.Copy(Path.Combine(Folder, "blankDB", "bdb"), file)
        Try
            Using ctx As New ExperimenterEntities(ConnectionString(file))
                Dim evt As New [Event] With {.EventName = "Price Cut"}
                evt.Event_Instances.Add(New Event_Instances With {.InstanceStartDate = New Date(2024, 5, 1), .InstanceEndDate = New Date(2024, 5, 7), .isPerpetual = False})
                ctx.Events.Add(evt)
                ' No timeframe, as a new outcome is made.
                Dim otc As New Outcome With {.OutcomeName = "Sales"}
                otc.Outcome_Data.Add(New Outcome_Data With {.OutcomeDate = New Date(2024, 5, 1), .OutcomeValue = "120"})
                ctx.Outcomes.Add(otc)
                Dim prd As New Prediction With {.PredictionName = "May", .Outcome = otc}
                ctx.Prediction_Events.Add(New Prediction_Events With {.Event = evt, .Prediction = prd})
                ctx.SaveChanges()
            End Using
            ' A new prediction is saved before an outcome is chosen, in a context of its own as MainWindow makes it.
            Using ctx As New ExperimenterEntities(ConnectionString(file))
                ctx.Predictions.Add(New Prediction With {.PredictionName = "New Prediction"})
                ctx.SaveChanges()
            End Using

            Using ctx As New ExperimenterEntities(ConnectionString(file))
                Assert.Equal(New Date(2024, 5, 7), ctx.Events.Single().Event_Instances.Single().InstanceEndDate.Value)
                Assert.Equal("120", ctx.Outcomes.Single().Outcome_Data.Single().OutcomeValue)
                Dim prd = ctx.Predictions.Single(Function(p) p.PredictionName = "May")
                Assert.Equal("Sales", prd.Outcome.OutcomeName)
                Assert.Equal("Price Cut", prd.Prediction_Events.Single().Event.EventName)
            End Using

            ' As AddEvent's delete: the prediction links in one context, the experiment in another.
            Using ctx As New ExperimenterEntities(ConnectionString(file)), innerctx As New ExperimenterEntities(ConnectionString(file))
                For Each itm In From tbl In ctx.Events Where tbl.EventName = "Price Cut"
                    For Each delItm In From tbl In innerctx.Prediction_Events Where tbl.EventID = itm.EventID
                        innerctx.Prediction_Events.Remove(delItm)
                    Next
                    ctx.Events.Remove(itm)
                Next
                innerctx.SaveChanges()
                ctx.SaveChanges()
            End Using

            Using ctx As New ExperimenterEntities(ConnectionString(file))
                Assert.Empty(ctx.Events)
                Assert.Empty(ctx.Event_Instances)
                Assert.Empty(ctx.Prediction_Events)
                Assert.Equal(0L, ctx.Predictions.Single(Function(p) p.PredictionName = "New Prediction").OutcomeID)
                Assert.Equal(0L, ctx.Outcomes.Single().TimeframeID)
            End Using
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class
