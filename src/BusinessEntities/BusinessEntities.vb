' Holds one model's prescription setup and turns its list of cFoodInModel items into a "FoodItems"
' table with one row per item and a run of numbered quantity columns F1, F2 and so on. There are
' three versions of the table: full, two-third and one-third. CreateDataset sizes the F columns
' from the model's check counts, the direct-ship flag and the cash-value-voucher quantities. It
' places each item's quantity into those columns, then drops empty columns, renumbers the rest and
' sums them into Total. Status is recomputed from the saved dates on each read.
' cMPContainerReadOnly and cMRxPPReadOnly are flat holders with the same save-check, prune and
' clone methods.
#Region " Imports "

Imports System.Collections.Generic
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

#End Region

Namespace BusinessEntities

#Region " Class:  cModelForProfile "

    ''' --- Class: cModelForProfile ------------------------------------------------
    ''' <summary>
    ''' Defining the ModelForProfile class.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <Serializable()>
    <HasSelfValidation()>
    Public Class cModelForProfile
        Inherits cWICBusinessObject

#Region "Properties"

        ''' <summary>
        ''' Filled by CreateFullDataset. Setting it directly replaces the table without rebuilding
        ''' it.
        ''' </summary>
        Public Property FullRxDataset As DataSet
            Get
                Return _fullRxDataset
            End Get
            Set(ByVal value As DataSet)
                _fullRxDataset = value
            End Set
        End Property
        Private _fullRxDataset As DataSet

        ''' <summary>
        ''' Filled by CreateTwoThirdDataset, which builds from the Partial2 counts and quantities.
        ''' </summary>
        Public Property TwoThirdRxDataset As DataSet
            Get
                Return _twoThirdrxDataset
            End Get
            Set(ByVal value As DataSet)
                _twoThirdrxDataset = value
            End Set
        End Property
        Private _twoThirdrxDataset As DataSet

        ''' <summary>
        ''' Filled by CreateOneThirdDataset, which builds from the Partial1 counts and quantities.
        ''' </summary>
        Public Property OneThirdRxDataset As DataSet
            Get
                Return _oneThirdRxDataset
            End Get
            Set(ByVal value As DataSet)
                _oneThirdRxDataset = value
            End Set
        End Property
        Private _oneThirdRxDataset As DataSet

        ''' <summary>
        ''' The getter recomputes the code on every read, so the stored value never survives a read.
        ''' "A" means today falls inside the saved effective and end dates, and "D" means it does
        ''' not.
        ''' </summary>
        Public Property Status As String
            Get
                ' Both ends are inclusive and only calendar dates are compared. For example, with
                ' EffectiveDtAsSaved on the 1st and EndDtAsSaved on the 31st, a read on the 31st
                ' gives "A" and a read on the next day gives "D".
                If DateTime.Now.Date >= EffectiveDtAsSaved.Date AndAlso DateTime.Now.Date <= EndDtAsSaved.Date Then
                    _status = "A"
                Else
                    _status = "D"
                End If
                Return _status
            End Get
            Set(ByVal value As String)
                ' A value set here is only visible through the field, because the next Get
                ' overwrites it.
                _status = value
            End Set
        End Property
        Private _status As String = String.Empty

        ''' <summary>
        '''   Indicates if the model has Food, has been verified by Food
        '''   Category travesal
        '''  </summary>
        Public ReadOnly Property FormulaInModel As Boolean
            Get
                ' Computed on first read and cached. Each dataset build clears the cache, so the
                ' build works from the current cFoodInModelList.
                If _formulaInModel.HasValue = False Then
                    ' Initialize the value.
                    _formulaInModel = False

                    Dim containerEnumerator As System.Collections.Generic.List(Of cFoodInModel).Enumerator = Me.cFoodInModelList.GetEnumerator
                    ' True as soon as one item has FormulaIn set or has MedicalFoodIn explicitly
                    ' True. Items with FormulaIn False and MedicalFoodIn Nothing or False are
                    ' skipped. An empty list gives False.
                    While containerEnumerator.MoveNext = True
                        If containerEnumerator.Current.FormulaIn = False Then
                            If containerEnumerator.Current.MedicalFoodIn.HasValue = True Then
                                If containerEnumerator.Current.MedicalFoodIn.Value = False Then
                                    Continue While
                                End If
                            Else
                                Continue While
                            End If
                        End If
                        _formulaInModel = True
                        Exit While
                    End While
                End If
                Return _formulaInModel.Value
            End Get
        End Property
        Private _formulaInModel As System.Nullable(Of Boolean)

        ''' <summary>
        '''   Indicates if the model has Direct Candidate Food, has been
        '''   verified by Food Category travesal
        '''  </summary>
        Public ReadOnly Property DirectCandidateInModel() As Boolean
            Get
                ' Cached on first read and cleared by each dataset build, like FormulaInModel.
                If _DirectCandidateInModel.HasValue = False Then
                    ' Initialize the value.
                    _DirectCandidateInModel = False

                    Dim containerEnumerator As System.Collections.Generic.List(Of cFoodInModel).Enumerator = Me.cFoodInModelList.GetEnumerator
                    While containerEnumerator.MoveNext = True
                        ' The first direct-ship candidate stops the scan. An empty list leaves the
                        ' value False.
                        If containerEnumerator.Current.DirectShipCandidateIn = True Then
                            _DirectCandidateInModel = True
                            Exit While
                        End If
                    End While
                End If
                Return _DirectCandidateInModel.Value
            End Get
        End Property
        Private _DirectCandidateInModel As System.Nullable(Of Boolean)

#End Region
#Region "Methods"

        ''' <summary>
        '''   Create dataset  for full/partial1/partial2
        ''' </summary>
        Private Function CreateDataset(ByVal type As Byte, mixedFI As Boolean, ebt As Boolean) As DataSet

            'Create table
            Dim resultSet As New DataSet()

            ' The table has fixed descriptive columns, then F columns in a fixed order. CVV
            ' columns come first, then one direct-ship column if needed, then formula columns,
            ' then the check columns for the chosen type. Type 1 is full, 2 uses the Partial2
            ' counts and 3 uses the Partial1 counts.
            Dim fsaTbl As New DataTable("FoodItems")

            fsaTbl.Columns.Add("CategoryID", GetType(Guid))
            fsaTbl.Columns.Add("CategoryDescription", GetType(String))
            fsaTbl.Columns.Add("ItemID", GetType(Guid))
            fsaTbl.Columns.Add("ItemDescription", GetType(String))
            fsaTbl.Columns.Add("Month", GetType(String))

            Dim totalCol As DataColumn = New DataColumn("Total", GetType(Decimal))
            fsaTbl.Columns.Add(totalCol)

            fsaTbl.Columns.Add("Direct", GetType(Boolean))
            fsaTbl.Columns.Add("CanDirect", GetType(Boolean))
            fsaTbl.Columns.Add("UOM", GetType(String))
            fsaTbl.Columns.Add("ContainerSizeCd", GetType(String))
            fsaTbl.Columns.Add("MedDocID", GetType(Guid))

            ' Stays DBNull for every row, because AddFoodRow writes DBNull here.
            Dim medDocNrCol = New DataColumn("MedDocNr", GetType(Byte))
            medDocNrCol.AllowDBNull = True
            fsaTbl.Columns.Add(medDocNrCol)

            'Add CashValueVoucherIn column
            fsaTbl.Columns.Add("CVV", GetType(Boolean))

            ' Add a hidden column to track the current row osition in the foodInModelList.
            ' It is very important because the values in the rows of the datatable can be repeated and we don't 
            ' have a way to match the row in the datatable with the item in the foodinmodel list
            fsaTbl.Columns.Add("ContainerDuplicationNr", GetType(Long))



            ' The four counts decide how many F columns are created and where each block starts.
            ' Each stays 0 when its setting is absent or does not apply.
            Dim directcolidx As Byte = 0, formulacolidx As Byte = 0,
                colidx As Byte = 0, UPCCVVColIdx As Byte = 0

            ' A Nothing check count leaves colidx at 0, so no check columns are reserved for this
            ' type.
            Select Case type

                Case 1

                    If FullChecksNr IsNot Nothing Then
                        colidx = FullChecksNr.Value
                    End If

                Case 2

                    If Partial2ChecksNr IsNot Nothing Then
                        colidx = Partial2ChecksNr.Value
                    End If

                Case 3

                    If Partial1ChecksNr IsNot Nothing Then
                        colidx = Partial1ChecksNr.Value
                    End If

            End Select

            ' Foods may have been added or removed since the flags were last read.
            _formulaInModel = Nothing
            _DirectCandidateInModel = Nothing

            ' One direct-ship column is reserved only outside EBT and only when at least one item
            ' is a candidate. That guarantees the column exists when such an item is written
            ' below.
            If ebt = False AndAlso DirectCandidateInModel Then
                directcolidx = 1
            End If

            'if it is childcare and one rodcusct is the formula type of food, then only create one column to save it its cost  for each food category
            'in dataset
            If ebt = False AndAlso mixedFI = False AndAlso FormulaInModel Then

                ' Formula columns are reserved only when the model is neither EBT nor mixed and
                ' holds a formula or medical food. Otherwise formula items fall into the mixed or
                ' EBT path, which has no formula offset.
                Select Case type

                    Case 1

                        If FullFormulaChecksNr IsNot Nothing Then

                            formulacolidx = FullFormulaChecksNr.Value

                        End If

                    Case 2

                        If Partial2FormulaChecksNr IsNot Nothing Then

                            formulacolidx = Partial2FormulaChecksNr.Value

                        End If

                    Case 3

                        If Partial1FormulaChecksNr IsNot Nothing Then

                            formulacolidx = Partial1FormulaChecksNr.Value

                        End If
                End Select

            End If

            ' Each voucher item gets one column per unit of its full quantity, whatever the type.
            ' For example, voucher items with FullItemQt 2 and 3 reserve 5 columns.
            If ebt Then
                UPCCVVColIdx = 0
            Else

                For Each container As cFoodInModel In Me.cFoodInModelList

                    If container.CashValueVoucherIn IsNot Nothing AndAlso
                        container.CashValueVoucherIn.Value Then

                        ' Convert.ToByte throws an OverflowException if the running total passes
                        ' 255.
                        UPCCVVColIdx = Convert.ToByte(UPCCVVColIdx + container.FullItemQt)

                    End If

                Next

            End If

            Dim I As Byte

            ' Creates F1 through the sum of all four counts. With 5 voucher columns, 1 direct
            ' column, 0 formula columns and 3 check columns, this creates F1 to F9. Those are the
            ' voucher columns F1 to F5, the direct column F6 and the check columns F7 to F9.
            For I = 1 To UPCCVVColIdx + directcolidx + formulacolidx + colidx

                fsaTbl.Columns.Add("F" + I.ToString(), GetType(Decimal))

            Next

            ' Counts voucher columns already filled, so each voucher item continues where the
            ' previous one stopped.
            Dim cvvcount As Byte = 0

            ' make a copy of the passed list
            Dim sortedList As New ClientList(Of cFoodInModel)
            sortedList.AddRange(Me.cFoodInModelList)

            ' Sort by the Cat number and then Prod desc
            If ebt Then
                sortedList.Sort(AddressOf CompareCategoryNrandSubCategoryNr)
            Else
                sortedList.Sort(AddressOf CompareCategoryNrandProductDesc)
            End If


            ' The sorted order decides which voucher columns each item gets and which
            ' ContainerDuplicationNr it receives.
            For Each item As cFoodInModel In sortedList

                ' StartFINr is a 1-based offset into the check (or formula-free) block. Nothing
                ' means start at the block's first column.
                Dim rowStartIdx As Byte? = item.StartFINr

                If rowStartIdx Is Nothing Then

                    rowStartIdx = 1

                End If

                Dim dr As DataRow = Nothing,
                    qty As Decimal

                ' Picks the quantity for the dataset being built. The voucher branch below ignores
                ' it.
                Select Case type

                    Case 1

                        qty = item.FullItemQt

                    Case 2

                        qty = item.Partial2ItemQt

                    Case 3

                        qty = item.Partial1ItemQt

                End Select

                dr = fsaTbl.NewRow

                ' Taken before the row is added, so it is the 0-based position among rows kept so
                ' far in sorted order. Skipped items leave no gap.
                Dim ContainerDuplicationNr = Convert.ToInt64(fsaTbl.Rows.Count)

                ' A False result means the item had no container, and its row is discarded.
                If AddFoodRow(dr, item, qty, ContainerDuplicationNr) = True Then

                    ' A direct-ship candidate puts its whole quantity in the single direct column,
                    ' UPCCVVColIdx + 1.
                    If Not ebt AndAlso item.DirectShipCandidateIn Then

                        dr("F" + (UPCCVVColIdx + directcolidx).ToString()) = qty

                    Else

                        If Not ebt AndAlso
                           item.CashValueVoucherIn IsNot Nothing AndAlso
                           item.CashValueVoucherIn.Value Then
                            ' One item could be repeated multiple times in the table
                            ' The part below handles that and creates the corresponding number of rows
                            Dim currColumnNrLocal As Byte = cvvcount + 1

                            ' Each voucher column holds a count of 1. The number of columns, taken
                            ' from FullItemQt, carries the quantity.
                            qty = 1

                            Dim itms As Short = Convert.ToInt16(item.FullItemQt)

                            cvvcount += itms

                            While itms > 0

                                ' Assign the value
                                dr("F" + currColumnNrLocal.ToString()) = qty

                                currColumnNrLocal += 1
                                itms -= 1S
                            End While

                        Else

                            ' Mixed and EBT models have formulacolidx 0, so every non-voucher,
                            ' non-direct item goes to the check block from its start offset.
                            If mixedFI OrElse ebt Then

                                ' Get the start and end index for the food columns.
                                Dim monthStartsWithFoodIndex As Byte = UPCCVVColIdx + directcolidx + rowStartIdx.Value
                                ' We add the +1 so that we have a predictable end index
                                Dim monthEndsWithFoodIndex As Byte = UPCCVVColIdx + directcolidx + colidx + 1

                                If item.AutoSplitAcrossFIIn = True Then

                                    ' The quantity is split as evenly as possible over the columns
                                    ' from the start offset to the block end, with earlier columns
                                    ' taking the remainder. For example, qty 7 over 3 columns
                                    ' gives 3, 2, 2. With StartFINr 2 and 3 check columns it
                                    ' spreads over 2 columns as 4 and 3.
                                    Dim howManyFoodColumns As Byte = (monthEndsWithFoodIndex - monthStartsWithFoodIndex)
                                    ' This takes care of the case when not setting the startFINumber. We then start from start from the first column (startFoodIndex - 1 the addition in the begining of this comment))
                                    If howManyFoodColumns = 0 Then
                                        ' Forcing 1 avoids a division by zero when the start
                                        ' offset lands on the end index.
                                        howManyFoodColumns = 1
                                    End If

                                    ' In EBT, a single column takes the whole quantity without the
                                    ' division loop.
                                    If howManyFoodColumns = 1 AndAlso ebt Then
                                        dr("F" + monthStartsWithFoodIndex.ToString()) = qty

                                    Else
                                        ' Integer division. The remainder is then handed out one
                                        ' unit per column from the first column onward.
                                        Dim qtPerColumn As Int16 = CType(qty, Long) \ CType(howManyFoodColumns, Long)
                                        Dim remainder As Integer = CType(qty Mod howManyFoodColumns, Integer)

                                        For I = monthStartsWithFoodIndex To monthEndsWithFoodIndex - 1

                                            Dim tempQtPerColumn As Int16 = qtPerColumn

                                            If remainder > 0 Then

                                                tempQtPerColumn += 1
                                                remainder -= 1

                                            End If

                                            ' Shares of zero are left DBNull, so a quantity
                                            ' smaller than the column count fills only the leading
                                            ' columns.
                                            If tempQtPerColumn > 0 Then

                                                dr("F" + I.ToString()) = tempQtPerColumn

                                            End If
                                        Next

                                    End If

                                Else

                                    ' Without auto-split, the whole quantity goes to the item's
                                    ' start column.
                                    dr("F" + monthStartsWithFoodIndex.ToString()) = qty

                                End If

                            Else

                                ' Formula and medical-food items in a non-mixed model use the
                                ' formula block. This block always starts at its first column and
                                ' ignores StartFINr.
                                If item.FormulaIn OrElse
                                    (item.MedicalFoodIn IsNot Nothing AndAlso
                                    item.MedicalFoodIn.Value) Then
                                    ' The block is the formulacolidx columns after the voucher and
                                    ' direct columns. The end index is exclusive.
                                    Dim monthStartsWithFoodIndex = UPCCVVColIdx + directcolidx + 1
                                    Dim monthEndsWithFoodIndex = UPCCVVColIdx + directcolidx + formulacolidx + 1

                                    If item.AutoSplitAcrossFIIn = True Then

                                        Dim howManyFoodColumns As Byte = (monthEndsWithFoodIndex - monthStartsWithFoodIndex)
                                        If howManyFoodColumns = 0 Then
                                            howManyFoodColumns = 1
                                        End If


                                        Dim qtPerColumn As Int16 = CType(qty, Long) \ CType(howManyFoodColumns, Long)
                                        Dim remainder As Integer = CType(qty Mod howManyFoodColumns, Integer)

                                        For I = monthStartsWithFoodIndex To monthEndsWithFoodIndex - 1

                                            Dim tempQtPerColumn As Int16 = qtPerColumn

                                            If remainder > 0 Then
                                                tempQtPerColumn += 1
                                                remainder -= 1
                                            End If

                                            If tempQtPerColumn > 0 Then

                                                dr("F" + I.ToString()) = tempQtPerColumn

                                            End If

                                        Next

                                    Else

                                        dr("F" + monthStartsWithFoodIndex.ToString()) = qty

                                    End If
                                Else

                                    ' Get the start and end index for the food columns.

                                    ' We add the +1 so that we have a predictable end index
                                    Dim monthStartsWithFoodIndex As Byte = UPCCVVColIdx + directcolidx + formulacolidx + rowStartIdx.Value
                                    ' Regular items use the check block after the formula columns,
                                    ' shifted by StartFINr. The end index is exclusive.
                                    Dim monthEndsWithFoodIndex = UPCCVVColIdx + directcolidx + formulacolidx + colidx + 1

                                    If item.AutoSplitAcrossFIIn = True Then

                                        Dim howManyFoodColumns As Byte = (monthEndsWithFoodIndex - monthStartsWithFoodIndex)
                                        If howManyFoodColumns = 0 Then
                                            howManyFoodColumns = 1
                                        End If


                                        Dim qtPerColumn As Int16 = CType(qty, Long) \ CType(howManyFoodColumns, Long)
                                        Dim remainder As Integer = CType(qty Mod howManyFoodColumns, Integer)

                                        For I = monthStartsWithFoodIndex To monthEndsWithFoodIndex - 1

                                            Dim tempQtPerColumn As Int16 = qtPerColumn

                                            If remainder > 0 Then
                                                tempQtPerColumn += 1
                                                remainder -= 1
                                            End If

                                            If tempQtPerColumn > 0 Then

                                                dr("F" + I.ToString()) = tempQtPerColumn

                                            End If
                                        Next

                                    Else

                                        dr("F" + monthStartsWithFoodIndex.ToString()) = qty

                                    End If

                                End If

                            End If

                        End If

                    End If

                    ' Only rows that AddFoodRow filled reach the table.
                    fsaTbl.Rows.Add(dr)

                End If

            Next


            'remove all columns which has no data at all
            Dim ColumnsToRemove As New List(Of DataColumn)
            Dim hasData As Boolean

            ' hasData ends up True when no row has a value in the column. Such F columns are
            ' marked for removal. With zero rows, every F column is marked. This relies on no
            ' fixed column name starting with "F".
            For Each column As DataColumn In fsaTbl.Columns

                hasData = True

                If column.ColumnName.Substring(0, 1) = "F" Then

                    For Each myRow As DataRow In fsaTbl.Rows

                        If DBNull.Value.Equals(myRow(column.ColumnName)) = False Then

                            hasData = False
                            Exit For

                        End If

                    Next

                    If hasData = True Then

                        ColumnsToRemove.Add(column)

                    End If


                End If

            Next

            ' Removal happens after the scan because changing Columns inside its own For Each
            ' would break the enumeration.
            For removeIdx As Integer = 0 To ColumnsToRemove.Count - 1

                fsaTbl.Columns.Remove(ColumnsToRemove.Item(removeIdx))

            Next

            Dim sumString As String = String.Empty, fColIdx As Byte = 1
            ' The surviving F columns are renumbered F1, F2 and so on in their current order.
            ' Ascending order means each target name has already been freed, so no
            ' DuplicateNameException arises. For example, if F2 of F1 to F3 was removed, F3
            ' becomes F2.
            For Each fcol As DataColumn In fsaTbl.Columns

                If fcol.ColumnName.Substring(0, 1) = "F" Then

                    fcol.ColumnName = "F" & fColIdx.ToString()

                    If sumString.Equals(String.Empty) Then
                        sumString = "ISNULL(" & fcol.ColumnName & ", 0)"
                    Else
                        sumString += " + ISNULL(" & fcol.ColumnName & ", 0)"
                    End If

                    fColIdx += 1

                End If

            Next
            ' Total is a computed column that adds the surviving F columns, counting DBNull as 0.
            ' The example above gives "ISNULL(F1, 0) + ISNULL(F2, 0)".
            totalCol.Expression = sumString

            resultSet.Tables.Add(fsaTbl)


            Return resultSet

        End Function

        ''' <summary>
        ''' Fills the descriptive columns and the row index, and returns True. When the container
        ''' check fails, it returns the default False and the caller drops the row. The qty argument
        ''' is not read here.
        ''' </summary>
        Private Function AddFoodRow(ByVal dr As DataRow, ByVal item As cFoodInModel, ByVal qty As Decimal,
                                    ByVal rowIdx As Long) As Boolean

            Dim ItemID As Guid = item.ContainerID

            ' Add only if the ItemID is present.
            If ItemID.Equals(Nothing) = False Then

                ' Show it for all models, but in the future the wgaf will be responsible for removing it
                ' if not applicable

                With item
                    dr("CategoryID") = .CategoryID
                    ' The category number and name are joined with one space. For example,
                    ' CategoryNr 3 and name "Milk" give "3 Milk".
                    dr("CategoryDescription") = .CategoryNr.ToString & " " & .CategoryName
                    dr("ItemID") = .ContainerID
                    dr("ItemDescription") = .FIDc
                    dr("Month") = .OddEvenCd
                    dr("CanDirect") = .DirectShipCandidateIn
                    dr("Direct") = False
                    dr("UOM") = .UOMCd
                    dr("ContainerSizeCd") = .ContainerSizeCd
                    dr("MedDocID") = Guid.Empty
                    dr("MedDocNr") = DBNull.Value

                    If .CashValueVoucherIn IsNot Nothing Then

                        dr("CVV") = .CashValueVoucherIn

                    Else

                        dr("CVV") = False

                    End If


                    ' Identifies the row when identical rows repeat in the table.
                    dr("ContainerDuplicationNr") = rowIdx

                    AddFoodRow = True

                End With

            End If

        End Function

        ''' <summary>
        ''' Rebuilds the full table from the current item list. It also clears the cached
        ''' FormulaInModel and DirectCandidateInModel values.
        ''' </summary>
        Public Sub CreateFullDataset(ByVal mixFormula As Boolean, ebt As Boolean)
            _fullRxDataset = CreateDataset(1, mixFormula, ebt)
        End Sub


        ''' <summary>
        ''' Builds with type 2, so it uses Partial2ChecksNr, Partial2FormulaChecksNr and
        ''' Partial2ItemQt.
        ''' </summary>
        Public Sub CreateTwoThirdDataset(ByVal mixFormula As Boolean, ebt As Boolean)
            _twoThirdrxDataset = CreateDataset(2, mixFormula, ebt)
        End Sub

        ''' <summary>
        ''' Builds with type 3, so it uses Partial1ChecksNr, Partial1FormulaChecksNr and
        ''' Partial1ItemQt.
        ''' </summary>
        Public Sub CreateOneThirdDataset(ByVal mixFormula As Boolean, ebt As Boolean)
            _oneThirdRxDataset = CreateDataset(3, mixFormula, ebt)
        End Sub

        ''' <summary>
        ''' Used outside EBT. Nothing sorts first, then items order by CategoryNr ascending, then by
        ''' FIDc ascending. It returns 0 only when both keys match.
        ''' </summary>
        Private Function CompareCategoryNrandProductDesc(ByVal x As cFoodInModel, ByVal y As cFoodInModel) As Integer

            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're 
                    ' equal. 
                    CompareCategoryNrandProductDesc = 0
                Else
                    ' If x is null and y is not null, y 
                    ' is greater. 
                    CompareCategoryNrandProductDesc = -1
                End If
            Else
                ' If x is not null and y is null, x is greater.
                If y Is Nothing Then
                    CompareCategoryNrandProductDesc = 1
                Else

                    Dim isgreater As Boolean = x.CategoryNr > y.CategoryNr, issmaller As Boolean = y.CategoryNr > x.CategoryNr

                    If isgreater = True Then

                        CompareCategoryNrandProductDesc = 1

                    ElseIf issmaller = True Then

                        CompareCategoryNrandProductDesc = -1

                    Else

                        ' FIDc is compared with the > operator in both directions, so a result of
                        ' 0 means neither is greater.
                        Dim isgreater2 As Boolean = x.FIDc > y.FIDc, issmaller2 As Boolean = y.FIDc > x.FIDc

                        If isgreater2 = True Then

                            CompareCategoryNrandProductDesc = 1

                        ElseIf issmaller2 = True Then

                            CompareCategoryNrandProductDesc = -1

                        Else
                            CompareCategoryNrandProductDesc = 0

                        End If

                    End If

                End If

            End If

        End Function

        ''' <summary>
        ''' Used for EBT. Nothing sorts first, then items order by CategoryNr ascending, then by
        ''' SubCategoryNr ascending.
        ''' </summary>
        Private Function CompareCategoryNrandSubCategoryNr(ByVal x As cFoodInModel, ByVal y As cFoodInModel) As Integer

            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're 
                    ' equal. 
                    CompareCategoryNrandSubCategoryNr = 0
                Else
                    ' If x is null and y is not null, y 
                    ' is greater. 
                    CompareCategoryNrandSubCategoryNr = -1
                End If
            Else
                ' If x is not null and y is null, x is greater.
                If y Is Nothing Then
                    CompareCategoryNrandSubCategoryNr = 1
                Else

                    Dim isgreater As Boolean = x.CategoryNr > y.CategoryNr, issmaller As Boolean = y.CategoryNr > x.CategoryNr

                    If isgreater = True Then

                        CompareCategoryNrandSubCategoryNr = 1

                    ElseIf issmaller = True Then

                        CompareCategoryNrandSubCategoryNr = -1

                    Else

                        Dim isgreater1 As Boolean = x.SubCategoryNr > y.SubCategoryNr, issmaller1 As Boolean = y.SubCategoryNr > x.SubCategoryNr

                        If isgreater1 = True Then

                            CompareCategoryNrandSubCategoryNr = 1

                        ElseIf issmaller1 = True Then

                            CompareCategoryNrandSubCategoryNr = -1

                        Else
                            CompareCategoryNrandSubCategoryNr = 0

                        End If

                    End If

                End If

            End If

        End Function


#End Region

#Region " Construction and Finalization "

        '*---------------------------------------------------------------------------------------*
        '* OVERLOADED CONSTRUCTOR:                                             TAG: cModelForProfile( ) *
        '*---------------------------------------------------------------------------------------*
        '* Purpose : Constructor                                                                 *
        '* Inputs  : None                                                                        *
        '*---------------------------------------------------------------------------------------*
        Public Sub New()

            MyBase.New()

            ' Do any other initialization.

        End Sub

#End Region ' Construction and Finalization

#Region " iBusinessEntity Implementation "


#Region " Class, DB and XML Property Tag Names "

#Region " DB and XML Columns Tag Names "

        ''' <summary>
        ''' Backing fields for the persisted values, copied one by one in CloneMe.
        ''' </summary>
        Private _Name As String
        ''' <summary>
        ''' The three check counts and the three formula check counts size the F column blocks in
        ''' CreateDataset. Nothing counts as 0.
        ''' </summary>
        Private _FullChecksNr As Nullable(Of [Byte])
        Private _Partial2ChecksNr As Nullable(Of [Byte])
        Private _Partial1ChecksNr As Nullable(Of [Byte])
        Private _DisplaySeqNr As [Byte]
        Private _DefaultModelIn As Boolean
        Private _ProfileID As Guid
        Private _ModelRxID As Guid
        Private _FullFormulaChecksNr As Nullable(Of [Byte])
        Private _Partial1FormulaChecksNr As Nullable(Of [Byte])
        Private _Partial2FormulaChecksNr As Nullable(Of [Byte])
        Private _EffectiveDt As DateTimeOffset
        ''' <summary>
        ''' Status reads only the AsSaved dates, not EffectiveDt or EndDt.
        ''' </summary>
        Private _EffectiveDtAsSaved As DateTimeOffset
        Private _EffectiveDtDate As Date
        Private _EndDt As DateTimeOffset
        Private _EndDtAsSaved As DateTimeOffset
        Private _EndDtDate As Date
#End Region

#End Region

#Region " Properties "
        Public Overridable Property Name() As String
            Get

                Return (Me._Name)

            End Get
            Set(ByVal value As String)


                Me._Name = value

            End Set
        End Property

        Public Overridable Property FullChecksNr() As Nullable(Of [Byte])
            Get

                Return (Me._FullChecksNr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._FullChecksNr = value

            End Set
        End Property

        Public Overridable Property Partial2ChecksNr() As Nullable(Of [Byte])
            Get

                Return (Me._Partial2ChecksNr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._Partial2ChecksNr = value

            End Set
        End Property

        Public Overridable Property Partial1ChecksNr() As Nullable(Of [Byte])
            Get

                Return (Me._Partial1ChecksNr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._Partial1ChecksNr = value

            End Set
        End Property

        Public Overridable Property DisplaySeqNr() As [Byte]
            Get

                Return (Me._DisplaySeqNr)

            End Get
            Set(ByVal value As [Byte])


                Me._DisplaySeqNr = value

            End Set
        End Property

        Public Overridable Property DefaultModelIn() As Boolean
            Get

                Return (Me._DefaultModelIn)

            End Get
            Set(ByVal value As Boolean)


                Me._DefaultModelIn = value

            End Set
        End Property

        Public Overridable Property ProfileID() As Guid
            Get

                Return (Me._ProfileID)

            End Get
            Set(ByVal value As Guid)


                Me._ProfileID = value

            End Set
        End Property

        Public Overridable Property ModelRxID() As Guid
            Get

                Return (Me._ModelRxID)

            End Get
            Set(ByVal value As Guid)


                Me._ModelRxID = value

            End Set
        End Property

        Public Overridable Property FullFormulaChecksNr() As Nullable(Of [Byte])
            Get

                Return (Me._FullFormulaChecksNr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._FullFormulaChecksNr = value

            End Set
        End Property

        Public Overridable Property Partial1FormulaChecksNr() As Nullable(Of [Byte])
            Get

                Return (Me._Partial1FormulaChecksNr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._Partial1FormulaChecksNr = value

            End Set
        End Property

        Public Overridable Property Partial2FormulaChecksNr() As Nullable(Of [Byte])
            Get

                Return (Me._Partial2FormulaChecksNr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._Partial2FormulaChecksNr = value

            End Set
        End Property

        Public Overridable Property EffectiveDt() As DateTimeOffset
            Get

                Return (Me._EffectiveDt)

            End Get
            Set(ByVal value As DateTimeOffset)


                Me._EffectiveDt = value

            End Set
        End Property

        Public Overridable Property EffectiveDtAsSaved() As DateTimeOffset
            Get

                Return (Me._EffectiveDtAsSaved)

            End Get
            Set(ByVal value As DateTimeOffset)

                Me._EffectiveDtAsSaved = value

            End Set
        End Property

        Public Overridable Property EffectiveDtDate() As Date
            Get

                Return (Me._EffectiveDtDate)

            End Get
            Set(ByVal value As Date)


                Me._EffectiveDtDate = value

            End Set
        End Property

        Public Overridable Property EndDt() As DateTimeOffset
            Get

                Return (Me._EndDt)

            End Get
            Set(ByVal value As DateTimeOffset)


                Me._EndDt = value

            End Set
        End Property

        Public Overridable Property EndDtAsSaved() As DateTimeOffset
            Get

                Return (Me._EndDtAsSaved)

            End Get
            Set(ByVal value As DateTimeOffset)


                Me._EndDtAsSaved = value

            End Set
        End Property

        Public Overridable Property EndDtDate() As Date
            Get

                Return (Me._EndDtDate)

            End Get
            Set(ByVal value As Date)


                Me._EndDtDate = value

            End Set
        End Property

        ''' <summary>
        ''' The items that CreateDataset, the cached flags, CheckIfSaveNeeded and CloneMe all work
        ''' from. Setting a new list does not clear the cached flags; only a dataset build does.
        ''' </summary>
        Private _cFoodInModelList As New ClientList(Of cFoodInModel)

        Public Overridable Property cFoodInModelList() As ClientList(Of cFoodInModel)
            Get

                Return (Me._cFoodInModelList)

            End Get
            Set(ByVal value As ClientList(Of cFoodInModel))


                Me._cFoodInModelList = value

            End Set
        End Property

        ''' <summary>
        ''' Items removed from the model that still need deleting. Any entry here makes
        ''' CheckIfSaveNeeded return True.
        ''' </summary>
        Private _cFoodInModelDeletedList As New ClientList(Of cFoodInModel)

        Public Overridable Property cFoodInModelDeletedList() As ClientList(Of cFoodInModel)
            Get

                Return (Me._cFoodInModelDeletedList)

            End Get
            Set(ByVal value As ClientList(Of cFoodInModel))


                Me._cFoodInModelDeletedList = value

            End Set
        End Property

        ''' <summary>
        ''' True if this object is new or changed, if any item still needs saving, or if the deleted
        ''' list has entries. Each check runs only while the result is still False.
        ''' </summary>
        Public Overridable Function CheckIfSaveNeeded() As Boolean


            CheckIfSaveNeeded = Me.isNew OrElse Me.isChanged


            If (CheckIfSaveNeeded = False) Then
                ' Stops at the first item that needs saving.
                For Each item As cFoodInModel In Me._cFoodInModelList
                    CheckIfSaveNeeded = item.CheckIfSaveNeeded

                    If (CheckIfSaveNeeded = True) Then

                        Exit For

                    End If

                Next item

            End If

            'Delete List
            If (CheckIfSaveNeeded = False) Then

                If (Me._cFoodInModelDeletedList.Count > 0) Then

                    CheckIfSaveNeeded = True

                End If

            End If

        End Function


        ''' <summary>
        ''' Prunes items with nothing to save and disposes them. Returns True only if this object is
        ''' unchanged and both lists end up empty.
        ''' </summary>
        Public Overridable Function RemoveUnchanged() As Boolean

            RemoveUnchanged = Not (Me.isNew OrElse Me.isChanged)

            Dim I As Integer = 0
            ' The index advances only when an item is kept, because RemoveAt shifts the next item
            ' into the current slot.
            While I <= Me._cFoodInModelList.Count - 1

                If (Me._cFoodInModelList(I).RemoveUnchanged) Then
                    Dim entity As cFoodInModel = Me._cFoodInModelList(I)
                    Me._cFoodInModelList.RemoveAt(I)
                    entity.Dispose()
                Else
                    I += 1
                    RemoveUnchanged = False
                End If

            End While

            I = 0
            ' New items in the deleted list were never stored, so they are dropped and disposed.
            ' Any stored item kept for deletion makes the result False.
            While I <= Me._cFoodInModelDeletedList.Count - 1

                If (Me._cFoodInModelDeletedList(I).isNew) Then
                    Dim entity As cFoodInModel = Me._cFoodInModelDeletedList(I)
                    Me._cFoodInModelDeletedList.RemoveAt(I)
                    entity.Dispose()
                Else
                    I += 1
                    RemoveUnchanged = False
                End If

            End While

        End Function

        ''' <summary>
        ''' Copies the persisted fields and deep-copies the item list through each item's CloneMe.
        ''' The deleted list, the built datasets and the cached flags are not copied.
        ''' </summary>
        Public Overridable Function CloneMe() As cModelForProfile

            Dim newEntity As New cModelForProfile

            newEntity.Name = Me._Name

            newEntity.FullChecksNr = Me._FullChecksNr

            newEntity.Partial2ChecksNr = Me._Partial2ChecksNr

            newEntity.Partial1ChecksNr = Me._Partial1ChecksNr

            newEntity.DisplaySeqNr = Me._DisplaySeqNr

            newEntity.DefaultModelIn = Me._DefaultModelIn

            newEntity.ProfileID = Me._ProfileID

            newEntity.ModelRxID = Me._ModelRxID

            newEntity.FullFormulaChecksNr = Me._FullFormulaChecksNr

            newEntity.Partial1FormulaChecksNr = Me._Partial1FormulaChecksNr

            newEntity.Partial2FormulaChecksNr = Me._Partial2FormulaChecksNr

            newEntity.EffectiveDt = Me._EffectiveDt

            newEntity.EffectiveDtAsSaved = Me._EffectiveDtAsSaved

            newEntity.EffectiveDtDate = Me._EffectiveDtDate

            newEntity.EndDt = Me._EndDt

            newEntity.EndDtAsSaved = Me._EndDtAsSaved

            newEntity.EndDtDate = Me._EndDtDate

            For Each item As cFoodInModel In Me._cFoodInModelList
                newEntity.cFoodInModelList.Add(item.CloneMe)
            Next item

            Return newEntity

        End Function


#End Region

#End Region

    End Class

#End Region


#Region " Class:  cMPContainerReadOnly "

    ''' --- Class: cMPContainerReadOnly ------------------------------------------------
    ''' <summary>
    ''' Defining the MPContainerReadOnly class.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <Serializable()>
    <HasSelfValidation()>
    Public Class cMPContainerReadOnly
        Inherits cWICBusinessObject

#Region " Construction and Finalization "

        '*---------------------------------------------------------------------------------------*
        '* OVERLOADED CONSTRUCTOR:                                             TAG: cMPContainerReadOnly( ) *
        '*---------------------------------------------------------------------------------------*
        '* Purpose : Constructor                                                                 *
        '* Inputs  : None                                                                        *
        '*---------------------------------------------------------------------------------------*
        Public Sub New()

            MyBase.New()

            ' Do any other initialization.

        End Sub


#End Region ' Construction and Finalization

#Region " iBusinessEntity Implementation "


#Region " Class, DB and XML Property Tag Names "

#Region " DB and XML Columns Tag Names "

        ''' <summary>
        ''' Flat record of one container's quantities for the full, two-third and one-third
        ''' versions.
        ''' </summary>
        Private _ID As Guid
        Private _MRx_ID As Guid
        Private _PCon_ID As Guid
        Private _FullItemQt As Short
        Private _Partial2ItemQt As Short
        Private _Partial1ItemQt As Short
        Private _OddEvenCd As String
        Private _StartFINr As Nullable(Of [Byte])

#End Region

#End Region

#Region " Properties "
        Public Overridable Property ID() As Guid
            Get

                Return (Me._ID)

            End Get
            Set(ByVal value As Guid)


                Me._ID = value

            End Set
        End Property

        Public Overridable Property MRx_ID() As Guid
            Get

                Return (Me._MRx_ID)

            End Get
            Set(ByVal value As Guid)


                Me._MRx_ID = value

            End Set
        End Property

        Public Overridable Property PCon_ID() As Guid
            Get

                Return (Me._PCon_ID)

            End Get
            Set(ByVal value As Guid)


                Me._PCon_ID = value

            End Set
        End Property

        Public Overridable Property FullItemQt() As Short
            Get

                Return (Me._FullItemQt)

            End Get
            Set(ByVal value As Short)


                Me._FullItemQt = value

            End Set
        End Property

        Public Overridable Property Partial2ItemQt() As Short
            Get

                Return (Me._Partial2ItemQt)

            End Get
            Set(ByVal value As Short)


                Me._Partial2ItemQt = value

            End Set
        End Property

        Public Overridable Property Partial1ItemQt() As Short
            Get

                Return (Me._Partial1ItemQt)

            End Get
            Set(ByVal value As Short)


                Me._Partial1ItemQt = value

            End Set
        End Property

        Public Overridable Property OddEvenCd() As String
            Get

                Return (Me._OddEvenCd)

            End Get
            Set(ByVal value As String)


                Me._OddEvenCd = value

            End Set
        End Property

        ''' <summary>
        ''' Nothing means start at the first column.
        ''' </summary>
        Public Overridable Property StartFINr() As Nullable(Of [Byte])
            Get

                Return (Me._StartFINr)

            End Get
            Set(ByVal value As Nullable(Of [Byte]))


                Me._StartFINr = value

            End Set
        End Property


        ''' <summary>
        ''' This holder has no child lists, so only its own new or changed state counts.
        ''' </summary>
        Public Overridable Function CheckIfSaveNeeded() As Boolean

            CheckIfSaveNeeded = Me.isNew OrElse Me.isChanged

        End Function


        Public Overridable Function RemoveUnchanged() As Boolean

            RemoveUnchanged = Not (Me.isNew OrElse Me.isChanged)

        End Function

        ''' <summary>
        ''' Field-by-field copy.
        ''' </summary>
        Public Overridable Function CloneMe() As cMPContainerReadOnly

            Dim newEntity As New cMPContainerReadOnly

            newEntity.ID = Me._ID

            newEntity.MRx_ID = Me._MRx_ID

            newEntity.PCon_ID = Me._PCon_ID

            newEntity.FullItemQt = Me._FullItemQt

            newEntity.Partial2ItemQt = Me._Partial2ItemQt

            newEntity.Partial1ItemQt = Me._Partial1ItemQt

            newEntity.OddEvenCd = Me._OddEvenCd

            newEntity.StartFINr = Me._StartFINr

            Return newEntity

        End Function

#End Region

#End Region

    End Class

#End Region

#Region " Class:  cMRxPPReadOnly "

    ''' --- Class: cMRxPPReadOnly ------------------------------------------------
    ''' <summary>
    ''' Defining the MRxPPReadOnly class.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <Serializable()>
    <HasSelfValidation()>
    Public Class cMRxPPReadOnly
        Inherits cWICBusinessObject

#Region " Construction and Finalization "

        '*---------------------------------------------------------------------------------------*
        '* OVERLOADED CONSTRUCTOR:                                             TAG: cMRxPPReadOnly( ) *
        '*---------------------------------------------------------------------------------------*
        '* Purpose : Constructor                                                                 *
        '* Inputs  : None                                                                        *
        '*---------------------------------------------------------------------------------------*
        Public Sub New()

            MyBase.New()

            ' Do any other initialization.

        End Sub


#End Region ' Construction and Finalization

#Region " iBusinessEntity Implementation "


#Region " Class, DB and XML Property Tag Names "

#Region " DB and XML Columns Tag Names "

        ''' <summary>
        ''' Flat record linking two IDs with a default-model flag.
        ''' </summary>
        Private _ID As Guid
        Private _MRx_ID As Guid
        Private _PPro_ID As Guid
        Private _DefaultModelIn As Boolean

#End Region

#End Region

#Region " Properties "
        Public Overridable Property ID() As Guid
            Get

                Return (Me._ID)

            End Get
            Set(ByVal value As Guid)

                Me._ID = value

            End Set
        End Property

        Public Overridable Property MRx_ID() As Guid
            Get

                Return (Me._MRx_ID)

            End Get
            Set(ByVal value As Guid)


                Me._MRx_ID = value

            End Set
        End Property

        Public Overridable Property PPro_ID() As Guid
            Get

                Return (Me._PPro_ID)

            End Get
            Set(ByVal value As Guid)


                Me._PPro_ID = value

            End Set
        End Property

        Public Overridable Property DefaultModelIn() As Boolean
            Get

                Return (Me._DefaultModelIn)

            End Get
            Set(ByVal value As Boolean)


                Me._DefaultModelIn = value

            End Set
        End Property

        ''' <summary>
        ''' Like cMPContainerReadOnly, only its own new or changed state counts.
        ''' </summary>
        Public Overridable Function CheckIfSaveNeeded() As Boolean

            CheckIfSaveNeeded = Me.isNew OrElse Me.isChanged

        End Function


        Public Overridable Function RemoveUnchanged() As Boolean

            RemoveUnchanged = Not (Me.isNew OrElse Me.isChanged)

        End Function

        ''' <summary>
        ''' Field-by-field copy of the four values.
        ''' </summary>
        Public Overridable Function CloneMe() As cMRxPPReadOnly

            Dim newEntity As New cMRxPPReadOnly

            newEntity.ID = Me._ID

            newEntity.MRx_ID = Me._MRx_ID

            newEntity.PPro_ID = Me._PPro_ID

            newEntity.DefaultModelIn = Me._DefaultModelIn

            Return newEntity

        End Function

#End Region

#End Region

    End Class

#End Region

End Namespace
