' Issue 4: the helpers of 001_BzCommon reach the main database through BzSQL, as the screens call them.
Public Class BzCommonTests
    ''' <summary>
    ''' Each test starts from TestDb.Init, so the seeded rows that the asserts rely on, such as
    ''' client 4's settlement row and product 1's code, are present whatever ran before.
    ''' </summary>
    Public Sub New()
        TestDb.Init()
    End Sub

    <Fact>
    Public Sub GetSettlementType_GivesTheClientsTypeInThisStore_AndZeroWithoutOne()
        ' CLng lets the comparison hold whatever numeric type GetSettlementType returns, and a
        ' client with no row must still come back as 0 rather than Nothing.
        Assert.Equal(2L, CLng(SaleInformation.GetSettlementType(4)))  ' seed: client 4, store 1, type 2
        Assert.Equal(0L, CLng(SaleInformation.GetSettlementType(1)))  ' no row for client 1
    End Sub

    <Fact>
    Public Sub InsertThingText_InsertsANewNote_ThenUpdatesIt()
        ' An ID 100 past the current maximum has no row yet, so the first InsertThingText call
        ' must take the insert path and the second the update path.
        Dim id As Long = CLng(BzSQL.GetDataScalar("Select max(ID) from Product_Thing")) + 100
        ' The lambda re-queries on every call, so each assert reads what the table holds after the
        ' preceding InsertThingText.
        Dim things = Function() BzSQL.GetDataTable("Select Things from Product_Thing where ID=" & id)
        ' An empty string is InsertThingText's success result for both the insert and the update.
        Assert.Equal("", BzProductThing.InsertThingText(id, "首次记录"))
        Assert.Equal("首次记录", things().Rows(0)(0))
        Assert.Equal("", BzProductThing.InsertThingText(id, "改后记录"))
        Dim dt = things()
        ' A single row proves the second call changed the existing note instead of adding another
        ' with the same ID.
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("改后记录", dt.Rows(0)(0))
    End Sub

    <Fact>
    Public Sub PopProducts_ReturnsTheOneMatch_AndNothingForAnEmptySearch()
        Dim r = BzPop.PopProducts("1001")  ' only product 1 has a code starting 1001
        Assert.Equal(1, CInt(r("PID")))
        Assert.Equal("阿莫西林胶囊", r("PName"))
        ' TestDialogs.Answer collects the text of every message shown while the action runs, so an
        ' empty list means the empty search returned Nothing without any message.
        Dim shown = TestDialogs.Answer(Sub() r = BzPop.PopProducts(""))
        Assert.Null(r)
        Assert.Empty(shown)
    End Sub

    <Fact>
    Public Sub PopProducts_SubmitWithEveryRowHiddenByTheNonZeroFilter_ReturnsNothing()
        ' Warehouse 2 holds no stock, so the non-zero filter leaves the picker's grid empty.
        Dim r As DataRow = Nothing, rows As Integer = -1, err As Exception = Nothing
        ' onDialog receives the picker PopProducts opens; the handler records the grid's row count
        ' and presses submit, and closes the form itself if the click throws so the call can still
        ' return.
        TestDialogs.Answer(Sub() r = BzPop.PopProducts("100", 2, True),
            onDialog:=Sub(d)
                          Dim p = DirectCast(d, PopProducts)
                          rows = p.Dgv.Rows.Count
                          Try
                              p.btnSubmit.PerformClick()
                          Catch ex As Exception
                              err = ex
                              p.Close()
                          End Try
                      End Sub)
        ' Zero rows, no exception and a Nothing result together show that submitting an empty grid
        ' just returns nothing.
        Assert.Equal(0, rows)
        Assert.Null(err)
        Assert.Null(r)
    End Sub

    <Fact>
    Public Sub URLEncoding_WritesEachWideCharacterAsTheHexOfItsTwoBytes()
        Assert.Equal("aD6D0CEC4b", New BzUpLoadFile().URLEncoding("a中文b"))   ' 中 D6D0, 文 CEC4
    End Sub

    <Fact>
    Public Sub DesignedTemplateWhoseSaveFails_ShowsTheError_AndKeepsTheEditedFile()
        Dim file = IO.Path.Combine(Application.StartupPath, "Template", "RPT2.rfm")
        ' A trigger that aborts every update of RPT_PrintTemplate makes the template save fail;
        ' the empty message list shows that creating it raised nothing.
        Assert.Empty(TestDialogs.Answer(Sub() BzSQL.ExecSQL("CREATE TRIGGER NoTemplateSave BEFORE UPDATE ON RPT_PrintTemplate BEGIN SELECT RAISE(ABORT, 'template is read-only'); END")))
        Try
            ' Exactly one message is expected, carrying the trigger's abort text, and the edited
            ' RPT2.rfm must still be on disk afterwards.
            Dim shown = TestDialogs.Answer(Sub() Call New RMPrint(2, New DataSet).PrintDesign())
            Assert.Contains("template is read-only", Assert.Single(shown))
            Assert.True(IO.File.Exists(file))
        Finally
            ' The Finally block drops the trigger and deletes the file even when an assert fails,
            ' so neither reaches later tests.
            TestDialogs.Answer(Sub() BzSQL.ExecSQL("DROP TRIGGER NoTemplateSave"))
            IO.File.Delete(file)
            PrintOut(2)
        End Try
    End Sub
End Class
