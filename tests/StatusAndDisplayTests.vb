''' <summary>
''' Status from dates, display texts, dates to save and a container under its product.
''' </summary>
Public Class StatusAndDisplayTests

    ''' <summary>
    ''' Built once when the class is first used, with the machine's offset for today, while each
    ''' Date.Today below is read at the time of the call.
    ''' </summary>
    Private Shared ReadOnly Today As New DateTimeOffset(Date.Today)

    ''' <summary>
    ''' Status is "A" only when today lies between the saved effective and end dates, both ends
    ''' included; otherwise it is "D".
    ''' </summary>
    <Fact>
    Public Sub SavedDateStatusIsInclusiveAtBothEndsAndIgnoresUnsavedEdits()
        ' Each reader gets the saved range; the unsaved EffectiveDt and EndDt it is also given lie a
        ' year off on the wrong side and must not count.
        Dim readers As New Dictionary(Of String, Func(Of DateTimeOffset, DateTimeOffset, String)) From {
            {"model", Function(eff, en) New cModelForProfile With {.EffectiveDtAsSaved = eff, .EndDtAsSaved = en,
                                                                 .EffectiveDt = eff.AddYears(1), .EndDt = en.AddYears(-1)}.Status},
            {"rule", Function(eff, en) New cFoodRuleForProfile With {.EffectiveDtAsSaved = eff, .EndDtAsSaved = en,
                                                                   .EffectiveDt = eff.AddYears(1), .EndDt = en.AddYears(-1)}.Status},
            {"mrx", Function(eff, en) New cMRxReadOnly With {.EffectiveDtAsSaved = eff, .EndDtAsSaved = en,
                                                           .EffectiveDt = eff.AddYears(1), .EndDt = en.AddYears(-1)}.Status}}
        ' In the first case both ends are today, so only an inclusive check at both ends gives
        ' "A". The unsaved dates would make it "D", since the effective date is a year ahead and
        ' the end date a year back.
        For Each entry In readers
            Dim status = entry.Value
            Assert.True("A" = status(Today, Today), entry.Key)
            ' A range wholly in the future and one wholly in the past must both read "D".
            Assert.True("D" = status(Today.AddDays(1), Today.AddDays(5)), entry.Key)
            Assert.True("D" = status(Today.AddDays(-5), Today.AddDays(-1)), entry.Key)
        Next

        ' The unsaved end date runs ten days past the saved one, so day 11 tells which one is
        ' read.
        Dim rule As New cFoodRuleForProfile With {.EffectiveDtAsSaved = Today, .EndDtAsSaved = Today.AddDays(10),
                                                  .EndDt = Today.AddDays(20)}
        ' Day −1 is before the saved start, day 10 is the inclusive saved end, and day 11 is past
        ' it.
        Assert.Equal("D", rule.GetStatusAsOfDate(Date.Today.AddDays(-1)))
        Assert.Equal("A", rule.GetStatusAsOfDate(Date.Today))
        Assert.Equal("A", rule.GetStatusAsOfDate(Date.Today.AddDays(10)))
        Assert.Equal("D", rule.GetStatusAsOfDate(Date.Today.AddDays(11)))
    End Sub

    <Fact>
    Public Sub DateFieldStatusReadsTheDateFieldsBothEndsInclusive()
        ' These classes read the plain Date fields. EffectiveDt is set a year ahead so that
        ' reading it instead would turn the today case into "D".
        Dim readers As New Dictionary(Of String, Func(Of Date, Date, String)) From {
            {"category", Function(eff, en) New cFoodCategoryReadOnly With {.EffectiveDtDate = eff, .EndDtDate = en, .EffectiveDt = Today.AddYears(1)}.Status},
            {"container", Function(eff, en) New cProdContainerReadOnly With {.EffectiveDtDate = eff, .EndDtDate = en, .EffectiveDt = Today.AddYears(1)}.Status},
            {"product", Function(eff, en) New cProductReadOnly With {.EffectiveDtDate = eff, .EndDtDate = en, .EffectiveDt = Today.AddYears(1)}.Status}}
        For Each entry In readers
            Dim status = entry.Value
            Assert.True("A" = status(Date.Today, Date.Today), entry.Key)
            Assert.True("D" = status(Date.Today.AddDays(1), Date.Today.AddDays(5)), entry.Key)
            Assert.True("D" = status(Date.Today.AddDays(-5), Date.Today.AddDays(-1)), entry.Key)
        Next
        ' EndDtDate is left at the default Date, which lies before today, so the range is empty
        ' and the status is "D".
        Assert.Equal("D", New cProductReadOnly With {.EffectiveDtDate = Date.Today}.Status)
    End Sub

    <Fact>
    Public Sub StatusUponEffectiveDateReadsTheEndDateOnly()
        ' EndDtDate is in the past and both effective dates are in the future. Only EndDt, ten
        ' days on, should decide the result.
        Dim product As New cProductReadOnly With {.EndDt = Today.AddDays(10), .EndDtDate = Date.Today.AddDays(-10),
                                                  .EffectiveDt = Today.AddDays(20), .EffectiveDtDate = Date.Today.AddDays(20)}
        Assert.Equal("A", product.StatusUponEffectiveDate(Date.Today))
        Assert.Equal("A", product.StatusUponEffectiveDate(Date.Today.AddDays(10)))
        ' A time of 15:00 on the end day still reads "A", so the end day counts in full.
        Assert.Equal("A", product.StatusUponEffectiveDate(Date.Today.AddDays(10).AddHours(15)))
        ' The day after EndDt reads "D".
        Assert.Equal("D", product.StatusUponEffectiveDate(Date.Today.AddDays(11)))
    End Sub

    <Fact>
    Public Sub DisplayTextsPadTheNumberAndTrimTheName()
        ' Category numbers pad to two digits and the name is trimmed.
        Assert.Equal("03 Milk", New cFoodCategoryReadOnly With {.CategoryNr = 3, .Name = " Milk "}.CategoryDisplayNumberAndName)
        ' A number wider than the padding, such as 120, is kept whole.
        Assert.Equal("120 Milk", New cFoodCategoryReadOnly With {.CategoryNr = 120, .Name = "Milk"}.CategoryDisplayNumberAndName)
        ' An empty name gives an empty text, not a bare number.
        Assert.Equal("", New cFoodCategoryReadOnly With {.CategoryNr = 3, .Name = ""}.CategoryDisplayNumberAndName)
        ' Subcategory numbers pad to three digits, so 7 becomes "007".
        Assert.Equal("007 Milk", New cProductReadOnly With {.SubCategoryNr = 7, .Name = " Milk "}.SubCategoryDisplayNumberAndName)
        ' An unset name also gives an empty text.
        Assert.Equal("", New cProductReadOnly With {.SubCategoryNr = 7}.SubCategoryDisplayNumberAndName)
    End Sub

    <Fact>
    Public Sub DatesToUseKeepTheSavedValueWhenTheClockTimeMatches()
        ' The saved value is 10:00 at an offset of +5 hours.
        Dim saved As New DateTimeOffset(Date.SpecifyKind(Date.Today.AddHours(10), DateTimeKind.Unspecified), TimeSpan.FromHours(5))
        ' The saved value's local clock time, under another offset.
        Dim sameClock As New DateTimeOffset(Date.SpecifyKind(saved.LocalDateTime, DateTimeKind.Unspecified), TimeSpan.FromHours(-3))
        Dim category As New cFoodCategoryReadOnly With {.EffectiveDt = sameClock, .EffectiveDtAsSaved = saved,
                                                        .EndDt = sameClock, .EndDtAsSaved = saved}
        ' When the edit is treated as unchanged, the saved value with its +5 offset is the one to
        ' use.
        Assert.Equal(TimeSpan.FromHours(5), category.EffectiveDtToUse.Offset)
        Assert.Equal(TimeSpan.FromHours(5), category.EndDtToUse.Offset)

        ' Moving a day on changes the clock time, so the edited value is used as given.
        Dim edited = sameClock.AddDays(1)
        category.EffectiveDt = edited
        category.EndDt = edited
        Assert.Equal(edited, category.EffectiveDtToUse)
        Assert.Equal(edited, category.EndDtToUse)
    End Sub

    <Fact>
    Public Sub ContainerUnderAProductTakesItsValuesAndTheProductsCategory()
        Dim container As New cProdContainerReadOnly With {.ID = Guid.NewGuid(), .FIDc = "Milk 1 gal", .Prorate1Pct = 33,
                                                          .EndDt = Today.AddDays(5), .EndDtDate = Date.Today.AddDays(5),
                                                          .AllowWithInfantIn = True}
        container.cDetailProductReadOnlyList.Add(New cDetailProductReadOnly)
        Dim product As New cProductReadOnly With {.FC_ID = Guid.NewGuid(), .SubCategoryNr = 7, .Name = "Milk"}

        Dim combined As New cProdContainerReadOnly(container, product)

        Assert.Equal(container.ID, combined.ID)
        Assert.Equal("Milk 1 gal", combined.FIDc)
        Assert.Equal(33D, combined.Prorate1Pct)
        Assert.Equal(container.EndDt, combined.EndDt)
        Assert.True(combined.AllowWithInfantIn)
        Assert.Same(container.cDetailProductReadOnlyList, combined.cDetailProductReadOnlyList)
        ' The category ID comes from the product's FC_ID, and the subcategory text from the
        ' product's padded number and name.
        Assert.Equal(product.FC_ID, combined.FoodCategoryID)
        Assert.Equal("007 Milk", combined.SubcategoryNumberAndName)
        ' The effective date is left at its default and the end date is five days on, so today
        ' falls in the range.
        Assert.Equal("A", combined.Status)
    End Sub

End Class
