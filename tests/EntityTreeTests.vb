''' <summary>
''' CheckIfSaveNeeded, RemoveUnchanged and CloneMe down the entity trees.
''' </summary>
Public Class EntityTreeTests

    ''' <summary>
    ''' Builds a tree with one unflagged child in each of the profile's three live lists, and one
    ''' unflagged leaf under both the rule and the model. All deleted lists are empty. Later tests
    ''' index each list at 0.
    ''' </summary>
    Private Shared Function NewProfile() As cPProfileReadOnly
        Dim rule As New cFoodRuleForProfile
        rule.cFoodInFoodRuleList.Add(New cFoodInFoodRule)
        Dim model As New cModelForProfile
        model.cFoodInModelList.Add(New cFoodInModel)
        Dim profile As New cPProfileReadOnly
        profile.cFoodRuleForProfileList.Add(rule)
        profile.cModelForProfileList.Add(model)
        profile.cFoodChangeList.Add(New cFoodChange)
        Return profile
    End Function

    ''' <summary>
    ''' Builds a product tree with one container holding one child in each of its three lists, plus
    ''' one formula rule product. No entry is flagged and nothing is deleted.
    ''' </summary>
    Private Shared Function NewProduct() As cProductReadOnly
        Dim container As New cProdContainerReadOnly
        container.cDetailProductReadOnlyList.Add(New cDetailProductReadOnly)
        container.cFIRebateRateROList.Add(New cFIRebateRateRO)
        container.cMPContainerReadOnlyList.Add(New cMPContainerReadOnly)
        Dim product As New cProductReadOnly
        product.cProdContainerReadOnlyList.Add(container)
        product.cFRProdReadOnlyList.Add(New cFRProdReadOnly)
        Return product
    End Function

    ''' <summary>
    ''' A fresh tree needs no save; after the change it does.
    ''' </summary>
    Private Shared Sub AssertSeen(Of T)(build As Func(Of T), check As Func(Of T, Boolean), change As Action(Of T))
        ' Calling build for each check gives a fresh tree, so a change made in one AssertSeen call
        ' never carries into the next.
        Dim tree As T = build()
        ' The tree must answer False before the change. Otherwise the True afterwards would not
        ' show that the change was detected.
        Assert.False(check(tree))
        change(tree)
        Assert.True(check(tree))
    End Sub

    <Fact>
    Public Sub ProfileSeesAChangeDeepInItsTree()
        Dim profile = NewProfile()
        Assert.False(profile.CheckIfSaveNeeded())

        ' This flag sits two levels down, on a food item in a rule in the profile. The profile has
        ' to walk both levels to see it.
        profile.cFoodRuleForProfileList(0).cFoodInFoodRuleList(0).isChanged = True

        Assert.True(profile.CheckIfSaveNeeded())
    End Sub

    <Fact>
    Public Sub ChangedNewOrDeletedNodesNeedASaveInEveryTree()
        ' Each call flips one flag or adds one deletion in a single list. If CheckIfSaveNeeded
        ' skips any list, the matching call stays False and fails.
        Dim check As Func(Of cPProfileReadOnly, Boolean) = Function(p) p.CheckIfSaveNeeded()
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.isNew = True)
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cFoodRuleForProfileList(0).isChanged = True)
        ' The added item has both flags False. The check still turns True, so a non-empty deleted
        ' list counts as needing a save on its own.
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cFoodRuleForProfileList(0).cFoodInFoodRuleDeletedList.Add(New cFoodInFoodRule))
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cFoodRuleForProfileDeletedList.Add(New cFoodRuleForProfile))
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cModelForProfileList(0).cFoodInModelList(0).isNew = True)
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cModelForProfileList(0).cFoodInModelDeletedList.Add(New cFoodInModel))
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cModelForProfileDeletedList.Add(New cModelForProfile))
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cFoodChangeList(0).isChanged = True)
        AssertSeen(AddressOf NewProfile, check, Sub(p) p.cFoodChangeDeletedList.Add(New cFoodChange))

        ' The same checks run for the product tree, at both the product level and the container
        ' level.
        Dim checkProduct As Func(Of cProductReadOnly, Boolean) = Function(p) p.CheckIfSaveNeeded()
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyList(0).cDetailProductReadOnlyList(0).isChanged = True)
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyList(0).cDetailProductReadOnlyDeletedList.Add(New cDetailProductReadOnly))
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyList(0).cFIRebateRateROList(0).isNew = True)
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyList(0).cFIRebateRateRODeletedList.Add(New cFIRebateRateRO))
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyList(0).cMPContainerReadOnlyList(0).isChanged = True)
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyList(0).cMPContainerReadOnlyDeletedList.Add(New cMPContainerReadOnly))
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cProdContainerReadOnlyDeletedList.Add(New cProdContainerReadOnly))
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cFRProdReadOnlyList(0).isNew = True)
        AssertSeen(AddressOf NewProduct, checkProduct, Sub(p) p.cFRProdReadOnlyDeletedList.Add(New cFRProdReadOnly))

        ' Here the live list is replaced through the initializer. The next call adds straight to
        ' the default deleted list, which shows that a new entity comes with its lists already
        ' created.
        AssertSeen(Function() New cFoodRuleReadOnly With {.cFRPPReadOnlyList = New ClientList(Of cFRPPReadOnly) From {New cFRPPReadOnly}},
                   Function(r) r.CheckIfSaveNeeded(), Sub(r) r.cFRPPReadOnlyList(0).isChanged = True)
        AssertSeen(Function() New cFoodRuleReadOnly, Function(r) r.CheckIfSaveNeeded(), Sub(r) r.cFRPPReadOnlyDeletedList.Add(New cFRPPReadOnly))
        AssertSeen(Function() New cMRxReadOnly With {.cMRxPPReadOnlyList = New ClientList(Of cMRxPPReadOnly) From {New cMRxPPReadOnly}},
                   Function(m) m.CheckIfSaveNeeded(), Sub(m) m.cMRxPPReadOnlyList(0).isNew = True)
        AssertSeen(Function() New cMRxReadOnly, Function(m) m.CheckIfSaveNeeded(), Sub(m) m.cMRxPPReadOnlyDeletedList.Add(New cMRxPPReadOnly))
        AssertSeen(Function() New cDetailProductReadOnlyDatasetEntity With {.cDetailProductReadOnlyList = New ClientList(Of cDetailProductReadOnly) From {New cDetailProductReadOnly}},
                   Function(d) d.CheckIfSaveNeeded(), Sub(d) d.cDetailProductReadOnlyList(0).isChanged = True)
        AssertSeen(Function() New cDetailProductReadOnlyDatasetEntity, Function(d) d.CheckIfSaveNeeded(), Sub(d) d.cDetailProductReadOnlyDeletedList.Add(New cDetailProductReadOnly))
        ' These entities have no child lists, so only their own isNew and isChanged decide.
        AssertSeen(Function() New cFoodCategory, Function(c) c.CheckIfSaveNeeded(), Sub(c) c.isChanged = True)
        AssertSeen(Function() New cFoodCategoryReadOnly, Function(c) c.CheckIfSaveNeeded(), Sub(c) c.isNew = True)
        AssertSeen(Function() New cWICFormulaLevelReadOnly, Function(c) c.CheckIfSaveNeeded(), Sub(c) c.isNew = True)
        AssertSeen(Function() New cUPCRebateRateRO, Function(c) c.CheckIfSaveNeeded(), Sub(c) c.isChanged = True)
    End Sub

    <Fact>
    Public Sub RemoveUnchangedPrunesAProfileDownToWhatMustBeSaved()
        Dim profile = NewProfile()
        Dim rule = profile.cFoodRuleForProfileList(0)
        ' A second item is added beside the unflagged one, and only this one is marked changed.
        Dim changedItem As New cFoodInFoodRule With {.isChanged = True}
        rule.cFoodInFoodRuleList.Add(changedItem)

        ' False here means something is left to save.
        Assert.False(profile.RemoveUnchanged())

        ' The rule stays even though its own flags are False, because it still holds a changed
        ' child. Its unflagged sibling goes. The model and the food change are unflagged, with
        ' only unflagged children, so they are removed entirely.
        Assert.Equal({rule}, profile.cFoodRuleForProfileList)
        Assert.Equal({changedItem}, rule.cFoodInFoodRuleList)
        Assert.Empty(profile.cModelForProfileList)
        Assert.Empty(profile.cFoodChangeList)
        ' Pruning kept what needs a save, so the profile still reports one.
        Assert.True(profile.CheckIfSaveNeeded())

        Dim unchanged = NewProfile()
        ' A tree with nothing flagged prunes down to empty and answers True, which tells an owner
        ' it may drop the whole entity.
        Assert.True(unchanged.RemoveUnchanged())
        Assert.Empty(unchanged.cFoodRuleForProfileList)
    End Sub

    ''' <summary>
    ''' On a fresh parent, an unchanged child and a never-saved deletion go while a changed child and
    ''' a saved deletion stay; a parent left with nothing answers True.
    ''' </summary>
    Private Shared Sub AssertPrunes(Of P As New, C As {cWICBusinessObject, New})(
            prune As Func(Of P, Boolean), live As Func(Of P, IList(Of C)), deleted As Func(Of P, IList(Of C)))
        Dim parent As New P
        ' There are four kinds of child here. An unflagged live child, a changed live child, a
        ' deleted child flagged new, and a deleted child with both flags False.
        Dim changed As New C With {.isChanged = True}, saved As New C
        live(parent).Add(New C) : live(parent).Add(changed)
        ' Deleted lists follow a different rule from live lists. Under the live rule the saved
        ' entry, with both flags False, would go. In a deleted list it stays, and only the entry
        ' flagged new is dropped.
        deleted(parent).Add(New C With {.isNew = True}) : deleted(parent).Add(saved)
        ' The parent keeps entries, so it answers False.
        Assert.False(prune(parent))
        Assert.Equal({changed}, live(parent))
        Assert.Equal({saved}, deleted(parent))

        ' A second fresh parent gets only entries that are expected to go. It is left empty in
        ' both lists and answers True.
        parent = New P
        live(parent).Add(New C) : deleted(parent).Add(New C With {.isNew = True})
        Assert.True(prune(parent))
        Assert.Empty(live(parent))
        Assert.Empty(deleted(parent))
    End Sub

    <Fact>
    Public Sub RemoveUnchangedKeepsOnlyChangedChildrenAndSavedDeletionsInEveryList()
        ' Each line pairs one parent type with one of its live and deleted lists. The lists differ
        ' in name for each type, so lambdas pick them for the shared helper.
        AssertPrunes(Of cPProfileReadOnly, cFoodRuleForProfile)(Function(p) p.RemoveUnchanged(), Function(p) p.cFoodRuleForProfileList, Function(p) p.cFoodRuleForProfileDeletedList)
        AssertPrunes(Of cPProfileReadOnly, cModelForProfile)(Function(p) p.RemoveUnchanged(), Function(p) p.cModelForProfileList, Function(p) p.cModelForProfileDeletedList)
        AssertPrunes(Of cPProfileReadOnly, cFoodChange)(Function(p) p.RemoveUnchanged(), Function(p) p.cFoodChangeList, Function(p) p.cFoodChangeDeletedList)
        AssertPrunes(Of cFoodRuleForProfile, cFoodInFoodRule)(Function(p) p.RemoveUnchanged(), Function(p) p.cFoodInFoodRuleList, Function(p) p.cFoodInFoodRuleDeletedList)
        AssertPrunes(Of cFoodRuleReadOnly, cFRPPReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cFRPPReadOnlyList, Function(p) p.cFRPPReadOnlyDeletedList)
        AssertPrunes(Of cModelForProfile, cFoodInModel)(Function(p) p.RemoveUnchanged(), Function(p) p.cFoodInModelList, Function(p) p.cFoodInModelDeletedList)
        AssertPrunes(Of cMRxReadOnly, cMRxPPReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cMRxPPReadOnlyList, Function(p) p.cMRxPPReadOnlyDeletedList)
        AssertPrunes(Of cProductReadOnly, cProdContainerReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cProdContainerReadOnlyList, Function(p) p.cProdContainerReadOnlyDeletedList)
        AssertPrunes(Of cProductReadOnly, cFRProdReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cFRProdReadOnlyList, Function(p) p.cFRProdReadOnlyDeletedList)
        AssertPrunes(Of cProdContainerReadOnly, cMPContainerReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cMPContainerReadOnlyList, Function(p) p.cMPContainerReadOnlyDeletedList)
        AssertPrunes(Of cProdContainerReadOnly, cDetailProductReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cDetailProductReadOnlyList, Function(p) p.cDetailProductReadOnlyDeletedList)
        AssertPrunes(Of cProdContainerReadOnly, cFIRebateRateRO)(Function(p) p.RemoveUnchanged(), Function(p) p.cFIRebateRateROList, Function(p) p.cFIRebateRateRODeletedList)
        AssertPrunes(Of cDetailProductReadOnlyDatasetEntity, cDetailProductReadOnly)(Function(p) p.RemoveUnchanged(), Function(p) p.cDetailProductReadOnlyList, Function(p) p.cDetailProductReadOnlyDeletedList)

        ' A parent flagged changed answers False even with every list empty, so its own flags
        ' count as well as what is left under it.
        Dim changedProfile As New cPProfileReadOnly With {.isChanged = True}
        Assert.False(changedProfile.RemoveUnchanged())
    End Sub

    <Fact>
    Public Sub CloneOfAProfileCopiesValuesAndClonesItsChildren()
        Dim profile = NewProfile()
        profile.ParticipantTypeCd = "C"
        profile.MinAgeMoNr = 12
        profile.cFoodRuleForProfileList(0).Name = "Milk rule"
        profile.cModelForProfileList(0).cFoodInModelList(0).FIDc = "Milk 1 gal"
        ' This deletion checks that the clone does not carry pending deletions over.
        profile.cFoodRuleForProfileDeletedList.Add(New cFoodRuleForProfile)

        Dim copy = profile.CloneMe()

        Assert.Equal("C", copy.ParticipantTypeCd)
        Assert.Equal(CType(12, Byte?), copy.MinAgeMoNr)
        ' NotSame shows the child was cloned rather than shared. Equal on Name shows its values
        ' were copied.
        Assert.NotSame(profile.cFoodRuleForProfileList(0), copy.cFoodRuleForProfileList(0))
        Assert.Equal("Milk rule", copy.cFoodRuleForProfileList(0).Name)
        Assert.NotSame(profile.cFoodRuleForProfileList(0).cFoodInFoodRuleList(0), copy.cFoodRuleForProfileList(0).cFoodInFoodRuleList(0))
        Assert.Equal("Milk 1 gal", copy.cModelForProfileList(0).cFoodInModelList(0).FIDc)
        Assert.NotSame(profile.cFoodChangeList(0), copy.cFoodChangeList(0))
        ' The copy's deleted list is empty even though the original holds one entry.
        Assert.Empty(copy.cFoodRuleForProfileDeletedList)
    End Sub

    ''' <summary>
    ''' Gives every writable scalar property of the entity its own non-default value, clones it and
    ''' compares the two; the names in notCopied are left out.
    ''' </summary>
    Private Shared Sub AssertScalarsCopied(Of T As New)(clone As Func(Of T, T), ParamArray notCopied() As String)
        Dim original As New T, n As Integer = 0
        ' Reflection picks public writable properties that are value types or strings. That leaves
        ' out child lists, the two state flags, which cloning does not copy, and any names in
        ' notCopied.
        Dim scalars = GetType(T).GetProperties().Where(
            Function(p) p.CanWrite AndAlso Not notCopied.Contains(p.Name) AndAlso p.Name <> "isNew" AndAlso
                        p.Name <> "isChanged" AndAlso (p.PropertyType.IsValueType OrElse p.PropertyType Is GetType(String))).ToList()
        For Each prop In scalars
            ' n starts at 1 and rises for each property. Every value is therefore non-default and
            ' distinct, so a property left unset or copied from a sibling fails the comparison.
            n += 1
            ' Nullable types are unwrapped so that a Byte? property, for example, gets a Byte
            ' value.
            Dim type = If(Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType)
            Dim value As Object
            If type Is GetType(String) Then
                value = "v" & n
            ElseIf type Is GetType(Guid) Then
                ' The first field is n, which is at least 1, so the Guid is never Guid.Empty.
                value = New Guid(n, 0, 0, New Byte(7) {})
            ElseIf type Is GetType(Boolean) Then
                ' Every Boolean gets True, its only non-default value. Two Boolean properties
                ' swapped by the clone would therefore go unnoticed.
                value = True
            ElseIf type Is GetType(DateTimeOffset) Then
                value = New DateTimeOffset(Date.Today.AddDays(n))
            ElseIf type Is GetType(Date) Then
                value = Date.Today.AddDays(-n)
            Else
                ' Other value types take n converted, so the third property, if it is a Byte, gets
                ' 3.
                value = Convert.ChangeType(n, type)
            End If
            prop.SetValue(original, value)
        Next
        Dim copy As T = clone(original)
        For Each prop In scalars
            ' Equals compares the boxed values. The message names the type and property so a
            ' failure points straight at the value that was not copied.
            Assert.True(Equals(prop.GetValue(original), prop.GetValue(copy)), GetType(T).Name & "." & prop.Name)
        Next
    End Sub

    <Fact>
    Public Sub CloneCopiesEveryScalarAndClonesLiveChildrenOnly()
        AssertScalarsCopied(Of cPProfileReadOnly)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cFoodRuleForProfile)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cFoodRuleReadOnly)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cModelForProfile)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cMRxReadOnly)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cProductReadOnly)(Function(e) e.CloneMe())
        ' These four properties of the container are left out of the comparison, so the clone is
        ' not required to reproduce them.
        AssertScalarsCopied(Of cProdContainerReadOnly)(Function(e) e.CloneMe(), "FoodCategoryID", "SubcategoryNumberAndName",
                                                       "ContainsDetailProducts", "ContainsActiveDetailProducts")
        AssertScalarsCopied(Of cFoodCategoryReadOnly)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cFoodInModel)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cFoodInFoodRule)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cFoodChange)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cFIRebateRateRO)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cUPCRebateRateRO)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cWICFormulaLevelReadOnly)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cMPContainerReadOnly)(Function(e) e.CloneMe())
        AssertScalarsCopied(Of cMRxPPReadOnly)(Function(e) e.CloneMe())

        Dim product = NewProduct()
        product.cProdContainerReadOnlyDeletedList.Add(New cProdContainerReadOnly)
        Dim container = product.cProdContainerReadOnlyList(0)
        ' Deletions are added at both levels to show that neither level's deleted list reaches the
        ' copy.
        container.cDetailProductReadOnlyDeletedList.Add(New cDetailProductReadOnly)
        Dim copy = product.CloneMe()
        ' Single also asserts that the copy's live list holds exactly one entry, so cloning added
        ' no duplicates.
        Dim containerCopy = copy.cProdContainerReadOnlyList.Single()
        Assert.NotSame(container, containerCopy)
        Assert.NotSame(container.cDetailProductReadOnlyList(0), containerCopy.cDetailProductReadOnlyList.Single())
        Assert.NotSame(container.cFIRebateRateROList(0), containerCopy.cFIRebateRateROList.Single())
        Assert.NotSame(container.cMPContainerReadOnlyList(0), containerCopy.cMPContainerReadOnlyList.Single())
        Assert.NotSame(product.cFRProdReadOnlyList(0), copy.cFRProdReadOnlyList.Single())
        Assert.Empty(copy.cProdContainerReadOnlyDeletedList)
        Assert.Empty(containerCopy.cDetailProductReadOnlyDeletedList)

        Dim rule As New cFoodRuleReadOnly
        rule.cFRPPReadOnlyList.Add(New cFRPPReadOnly)
        Assert.NotSame(rule.cFRPPReadOnlyList(0), rule.CloneMe().cFRPPReadOnlyList.Single())
        Dim mrx As New cMRxReadOnly
        mrx.cMRxPPReadOnlyList.Add(New cMRxPPReadOnly)
        mrx.cMRxPPReadOnlyDeletedList.Add(New cMRxPPReadOnly)
        Assert.NotSame(mrx.cMRxPPReadOnlyList(0), mrx.CloneMe().cMRxPPReadOnlyList.Single())
        ' CloneMe is called again here and returns a separate copy. Its deleted list is empty even
        ' though the original holds one entry.
        Assert.Empty(mrx.CloneMe().cMRxPPReadOnlyDeletedList)
        Dim model As New cModelForProfile
        model.cFoodInModelDeletedList.Add(New cFoodInModel)
        Assert.Empty(model.CloneMe().cFoodInModelDeletedList)
    End Sub

End Class
