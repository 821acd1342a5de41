''' <summary>
''' The FoodItems table of the full, two-thirds and one-third issuance datasets.
''' </summary>
Public Class IssuanceDatasetTests

    ''' <summary>
    ''' Each item gets its own non-empty ContainerID because an item whose container is Guid.Empty
    ''' adds no row.
    ''' </summary>
    Private Shared Function Food(categoryNr As Byte, description As String, quantity As Decimal) As cFoodInModel
        Return New cFoodInModel With {.ContainerID = Guid.NewGuid(), .CategoryNr = categoryNr, .FIDc = description,
                                      .FullItemQt = quantity}
    End Function

    ''' <summary>
    ''' The F column names, then a line per row: "description:F1|F2|...=Total", an empty cell as "".
    ''' </summary>
    Private Shared Function Layout(data As DataSet) As String()
        Dim table As DataTable = data.Tables("FoodItems")
        Dim fColumns = table.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName.StartsWith("F")).ToList()
        Dim lines As New List(Of String) From {String.Join("|", fColumns.Select(Function(c) c.ColumnName))}
        For Each row As DataRow In table.Rows
            ' The "0.##" format drops trailing zeros, so 2.50 shows as 2.5 and 3.00 as 3.
            Dim cells = fColumns.Select(Function(c) If(IsDBNull(row(c)), "", CDec(row(c)).ToString("0.##")))
            lines.Add(row("ItemDescription") & ":" & String.Join("|", cells) & "=" & CDec(row("Total")).ToString("0.##"))
        Next
        Return lines.ToArray()
    End Function

    <Fact>
    Public Sub FullDatasetLaysOutVoucherDirectFormulaAndFoodColumns()
        Dim model As New cModelForProfile With {.FullChecksNr = 3, .FullFormulaChecksNr = 1}
        Dim voucher = Food(8, "Voucher", 2) : voucher.CashValueVoucherIn = True
        Dim direct = Food(1, "Direct formula", 4) : direct.DirectShipCandidateIn = True
        Dim formula = Food(1, "Formula", 9) : formula.FormulaIn = True
        Dim milk = Food(3, "Milk", 7) : milk.AutoSplitAcrossFIIn = True
        milk.CategoryName = "Milk"
        ' Items are added in mixed order. The rows come out ordered by category number and then by
        ' description: the two category 1 items, then milk, then the voucher.
        model.cFoodInModelList.AddRange({voucher, milk, formula, direct})

        model.CreateFullDataset(False, False)

        ' Three food checks and one formula check give two voucher columns, one direct column, one
        ' formula column and three food columns. Milk's 7 split over three columns is 3, 2, 2,
        ' with the remainder going to the earliest column.
        Assert.Equal({"F1|F2|F3|F4|F5|F6|F7",
                      "Direct formula:||4||||=4",
                      "Formula:|||9|||=9",
                      "Milk:||||3|2|2=7",
                      "Voucher:1|1|||||=2"}, Layout(model.FullRxDataset))
        Dim milkRow As DataRow = model.FullRxDataset.Tables("FoodItems").Rows(2)
        Assert.Equal("3 Milk", CStr(milkRow("CategoryDescription")))
        Assert.Equal(milk.ContainerID, CType(milkRow("ItemID"), Guid))
        ' The milk row is the third row, and its ContainerDuplicationNr is 2.
        Assert.Equal(2L, CLng(milkRow("ContainerDuplicationNr")))
        ' Building the dataset leaves the model's own list in its original order.
        Assert.Equal({voucher, milk, formula, direct}, model.cFoodInModelList)
    End Sub

    <Fact>
    Public Sub FoodColumnsSplitRemainderFirstFromTheStartFINrColumn()
        Dim model As New cModelForProfile With {.FullChecksNr = 3}
        Dim cheese = Food(3, "Cheese", 2) : cheese.StartFINr = 3
        Dim eggs = Food(3, "Eggs", 7) : eggs.StartFINr = 2 : eggs.AutoSplitAcrossFIIn = True
        Dim juice = Food(3, "Juice", 2) : juice.AutoSplitAcrossFIIn = True
        Dim milk = Food(3, "Milk", 7) : milk.AutoSplitAcrossFIIn = True
        model.cFoodInModelList.AddRange({milk, juice, eggs, cheese})

        model.CreateFullDataset(False, False)

        ' Juice's 2 over three columns gives 1, 1 and leaves the third blank. Eggs start at column
        ' 2 and split 7 over two columns as 4, 3. Cheese is not split, so all 2 lands in column 3.
        Assert.Equal({"F1|F2|F3", "Cheese:||2=2", "Eggs:|4|3=7", "Juice:1|1|=2", "Milk:3|2|2=7"},
                     Layout(model.FullRxDataset))
    End Sub

    <Fact>
    Public Sub PartialDatasetsTakeTheirOwnCountsAndQuantities()
        Dim model As New cModelForProfile With {.FullChecksNr = 3, .Partial2ChecksNr = 2, .Partial1ChecksNr = 1,
                                                .FullFormulaChecksNr = 3, .Partial2FormulaChecksNr = 2,
                                                .Partial1FormulaChecksNr = 1}
        Dim voucher = Food(8, "Voucher", 1) : voucher.CashValueVoucherIn = True
        Dim formula = Food(1, "Formula", 9) : formula.FormulaIn = True : formula.AutoSplitAcrossFIIn = True
        formula.Partial2ItemQt = 5 : formula.Partial1ItemQt = 3
        Dim milk = Food(3, "Milk", 6) : milk.AutoSplitAcrossFIIn = True
        milk.Partial2ItemQt = 4 : milk.Partial1ItemQt = 2
        model.cFoodInModelList.AddRange({voucher, formula, milk})

        ' The two-thirds build uses the Partial2 counts and quantities, and the one-third build
        ' uses the Partial1 counts and quantities. Formula 5 over two formula checks gives 3, 2.
        model.CreateTwoThirdDataset(False, False)
        model.CreateOneThirdDataset(False, False)

        Assert.Equal({"F1|F2|F3|F4|F5", "Formula:|3|2||=5", "Milk:|||2|2=4", "Voucher:1||||=1"},
                     Layout(model.TwoThirdRxDataset))
        Assert.Equal({"F1|F2|F3", "Formula:|3|=3", "Milk:||2=2", "Voucher:1||=1"}, Layout(model.OneThirdRxDataset))
        ' Each Create call fills only its own dataset, so the full one stays Nothing.
        Assert.Null(model.FullRxDataset)
    End Sub

    <Fact>
    Public Sub EbtUsesOnlyFoodColumnsAndSortsBySubcategory()
        Dim model As New cModelForProfile With {.FullChecksNr = 2, .FullFormulaChecksNr = 1}
        Dim directMilk = Food(3, "A milk", 4) : directMilk.SubCategoryNr = 2 : directMilk.DirectShipCandidateIn = True
        Dim milk = Food(3, "B milk", 5) : milk.SubCategoryNr = 1 : milk.AutoSplitAcrossFIIn = True
        Dim voucher = Food(8, "Voucher", 2) : voucher.CashValueVoucherIn = True : voucher.StartFINr = 2
        ' A split over a single column writes the quantity as it is.
        Dim formula = Food(1, "Formula", 2.5D) : formula.FormulaIn = True : formula.AutoSplitAcrossFIIn = True
        formula.StartFINr = 2
        model.cFoodInModelList.AddRange({voucher, directMilk, milk, formula})

        ' With the second argument True, there are only food columns, F1 and F2. Voucher, direct
        ' and formula items land in them too. Direct milk, unsplit, takes column 1. The voucher
        ' starts at column 2.
        model.CreateFullDataset(False, True)

        ' Rows are ordered by category and then by subcategory. B milk with subcategory 1 comes
        ' before A milk with subcategory 2, despite their names.
        Assert.Equal({"F1|F2", "Formula:|2.5=2.5", "B milk:3|2=5", "A milk:4|=4", "Voucher:|2=2"},
                     Layout(model.FullRxDataset))
        Dim rows = model.FullRxDataset.Tables("FoodItems").Rows
        Assert.True(CBool(rows(2)("CanDirect")))
        Assert.True(CBool(rows(3)("CVV")))
    End Sub

    <Fact>
    Public Sub MixFormulaPutsFormulaItemsInTheFoodColumns()
        Dim model As New cModelForProfile With {.FullChecksNr = 2, .FullFormulaChecksNr = 1}
        Dim direct = Food(1, "Direct", 3) : direct.DirectShipCandidateIn = True
        Dim formula = Food(1, "Formula", 4) : formula.FormulaIn = True : formula.AutoSplitAcrossFIIn = True
        model.cFoodInModelList.AddRange({formula, direct})

        ' With the first argument True, the formula item moves into the food columns and 4 splits
        ' as 2, 2. The direct item keeps its own column.
        model.CreateFullDataset(True, False)

        Assert.Equal({"F1|F2|F3", "Direct:3||=3", "Formula:|2|2=4"}, Layout(model.FullRxDataset))
    End Sub

    <Fact>
    Public Sub MedicalFoodMakesAFormulaModelAndIgnoresStartFINr()
        Dim model As New cModelForProfile With {.FullChecksNr = 2, .FullFormulaChecksNr = 1}
        Dim medical = Food(1, "Medical", 5) : medical.MedicalFoodIn = True : medical.StartFINr = 2
        Dim milk = Food(3, "Milk", 4) : milk.AutoSplitAcrossFIIn = True
        model.cFoodInModelList.AddRange({milk, medical})

        model.CreateFullDataset(False, False)

        Assert.True(model.FormulaInModel)
        Assert.False(model.DirectCandidateInModel)
        ' The medical item fills the single formula column whole, despite StartFINr 2. Milk splits
        ' over the two food columns.
        Assert.Equal({"F1|F2|F3", "Medical:5||=5", "Milk:|2|2=4"}, Layout(model.FullRxDataset))

        Dim plain As New cModelForProfile
        plain.cFoodInModelList.Add(New cFoodInModel With {.MedicalFoodIn = Nothing})
        plain.cFoodInModelList.Add(New cFoodInModel With {.MedicalFoodIn = False})
        Assert.False(plain.FormulaInModel)
        Assert.False(plain.DirectCandidateInModel)

        ' Foods added after the flags were read still get their own columns in the next build.
        Dim direct = Food(1, "Direct", 3) : direct.DirectShipCandidateIn = True
        Dim formula = Food(1, "Formula", 5) : formula.FormulaIn = True : formula.AutoSplitAcrossFIIn = True
        plain.FullChecksNr = 1 : plain.FullFormulaChecksNr = 1
        plain.cFoodInModelList.AddRange({direct, formula})
        ' One formula check gives a formula column. The single food column has no items, so it is
        ' dropped.
        plain.CreateFullDataset(False, False)
        Assert.Equal({"F1|F2", "Direct:3|=3", "Formula:|5=5"}, Layout(plain.FullRxDataset))
    End Sub

    <Fact>
    Public Sub ItemsWithoutContainerAddNoRowAndEmptyColumnsAreRenumbered()
        Dim model As New cModelForProfile With {.FullChecksNr = 3}
        Dim voucher = Food(8, "Voucher", 1) : voucher.CashValueVoucherIn = True
        Dim cheese = Food(3, "Cheese", 2) : cheese.StartFINr = 3
        Dim noContainer = Food(1, "No container", 5) : noContainer.ContainerID = Guid.Empty
        model.cFoodInModelList.AddRange({voucher, noContainer, cheese})

        model.CreateFullDataset(False, False)

        ' The item with no container adds no row. Cheese starts in food column 3, but the empty
        ' columns are removed and renumbered, so it appears as F2.
        Assert.Equal({"F1|F2", "Cheese:|2=2", "Voucher:1|=1"}, Layout(model.FullRxDataset))
        Dim rows = model.FullRxDataset.Tables("FoodItems").Rows
        ' The skipped item leaves no gap, so the numbers run 0, 1.
        Assert.Equal({0L, 1L}, rows.Cast(Of DataRow).Select(Function(r) CLng(r("ContainerDuplicationNr"))))

        Dim empty As New cModelForProfile With {.FullChecksNr = 3}
        empty.CreateFullDataset(False, False)
        ' With no items there are no rows and no F columns. Layout returns only an empty header
        ' line.
        Assert.Equal({""}, Layout(empty.FullRxDataset))
    End Sub

End Class
