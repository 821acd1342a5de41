''' <summary>
''' Builds a prescription model, prints its full issuance dataset, then asks a profile holding the
''' model whether it needs a save.
''' </summary>
Module Program

    Sub Main()
        ' The check counts set here decide the issuance columns. By the layouts the tests expect,
        ' three food checks and one formula check give F1 to F7: voucher columns come first, then
        ' one column for the direct-ship item, one formula column and three food columns.
        Dim model As New cModelForProfile With {.Name = "Child 1-4", .FullChecksNr = 3, .FullFormulaChecksNr = 1}

        model.cFoodInModelList.Add(Food(8, "Fruit and vegetables", "Cash value voucher", 2, cvv:=True))
        model.cFoodInModelList.Add(Food(1, "Formula", "Formula shipped direct", 4, direct:=True))
        model.cFoodInModelList.Add(Food(1, "Formula", "Formula powder 12.4 oz", 9, formula:=True, split:=True))
        model.cFoodInModelList.Add(Food(3, "Milk", "Milk 1 gal", 7, split:=True))
        ' StartFINr 2 and no split put all 36 in the second food column. With the layout above,
        ' that column is F6.
        model.cFoodInModelList.Add(Food(5, "Cereal", "Cereal 36 oz", 36, start:=2))

        model.CreateFullDataset(False, False)
        Dim table As DataTable = model.FullRxDataset.Tables("FoodItems")

        Dim fColumns = table.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName.StartsWith("F")).ToList()
        Console.WriteLine(String.Join(", ", table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Console.WriteLine()
        Console.WriteLine("{0,-26}{1}  Total", "ItemDescription", String.Concat(fColumns.Select(Function(c) c.ColumnName.PadLeft(4))))
        For Each row As DataRow In table.Rows
            ' A DBNull cell means the item has nothing in that column. It prints as blank padding
            ' so the columns stay aligned.
            Dim cells = fColumns.Select(Function(c) If(IsDBNull(row(c)), "", row(c).ToString()).PadLeft(4))
            Console.WriteLine("{0,-26}{1}  {2}", row("ItemDescription"), String.Concat(cells), row("Total"))
        Next

        Dim profile As New cPProfileReadOnly With {.ParticipantTypeCd = "C"}
        profile.cModelForProfileList.Add(model)
        Console.WriteLine()
        Console.WriteLine("Profile needs a save: {0}", profile.CheckIfSaveNeeded())
        ' Index 3 is the milk item. The build leaves the model's list in the order the items were
        ' added. The profile's check has to reach this flag through the model.
        model.cFoodInModelList(3).isChanged = True
        Console.WriteLine("After a food item is changed: {0}", profile.CheckIfSaveNeeded())
    End Sub

    Private Function Food(categoryNr As Byte, category As String, description As String, quantity As Decimal,
                          Optional cvv As Boolean = False, Optional direct As Boolean = False,
                          Optional formula As Boolean = False, Optional split As Boolean = False,
                          Optional start As Byte? = Nothing) As cFoodInModel
        ' Each item gets its own non-empty ContainerID because an item whose container is
        ' Guid.Empty adds no row. Optional flags stay False unless they are named.
        Return New cFoodInModel With {
            .ContainerID = Guid.NewGuid(), .CategoryID = Guid.NewGuid(), .CategoryNr = categoryNr,
            .CategoryName = category, .FIDc = description, .FullItemQt = quantity,
            .CashValueVoucherIn = cvv, .DirectShipCandidateIn = direct, .FormulaIn = formula,
            .AutoSplitAcrossFIIn = split, .StartFINr = start}
    End Function

End Module
