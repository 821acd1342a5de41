' Groups read-only detail product rows into a live list and a deleted list, alongside service
' messages. CheckIfSaveNeeded reports whether either list holds work to save, and RemoveUnchanged
' trims both lists down to the rows that still matter, disposing the ones it drops.
Option Explicit On
Option Infer Off
Option Strict On

Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace BusinessEntities
Public Class cDetailProductReadOnlyDatasetEntity

#Region "Properties"

    Public Overridable Property cServiceMessages As New ClientList(Of String)
    Public Overridable Property cDetailProductReadOnlyList As New ClientList(Of cDetailProductReadOnly)

    Public Overridable Property cDetailProductReadOnlyDeletedList As New ClientList(Of cDetailProductReadOnly)

#End Region

#Region "Public Methods"

    Public Overridable Function CheckIfSaveNeeded() As Boolean

        Dim saveNeeded As Boolean = False

        ' Stops at the first row that needs a save; the loop reads the auto-property backing field
        ' directly.
        For Each item As cDetailProductReadOnly In Me._cDetailProductReadOnlyList
            saveNeeded = item.CheckIfSaveNeeded
            If saveNeeded Then
                Exit For
            End If
        Next

        ' Any entry in the deleted list forces a save on its own, even when every live row is
        ' unchanged.
        saveNeeded = saveNeeded OrElse Me._cDetailProductReadOnlyDeletedList.Count > 0

        Return saveNeeded
    End Function

    Public Overridable Function RemoveUnchanged() As Boolean
        Dim nothingKeptFromList As Boolean = True

        Dim i As Integer = 0
        ' i advances only when a row is kept, because RemoveAt shifts the next row into slot i;
        ' rows [unchanged, edited, unchanged] leave just the edited row, with i ending at 1.
        While i <= Me._cDetailProductReadOnlyList.Count - 1

            If Me._cDetailProductReadOnlyList(i).RemoveUnchanged Then
                Dim item As cDetailProductReadOnly = Me._cDetailProductReadOnlyList(i)
                Me._cDetailProductReadOnlyList.RemoveAt(i)
                item.Dispose()

            Else
                i += 1
                nothingKeptFromList = False
            End If

        End While

        i = 0
        While i <= Me._cDetailProductReadOnlyDeletedList.Count - 1

            ' Deleted rows flagged isNew are removed and disposed; all the others stay.
            If Me._cDetailProductReadOnlyDeletedList(i).isNew Then
                Dim item As cDetailProductReadOnly = Me._cDetailProductReadOnlyDeletedList(i)
                Me._cDetailProductReadOnlyDeletedList.RemoveAt(i)
                item.Dispose()

            Else
                i += 1
                nothingKeptFromList = False
            End If

        End While

        ' True only when neither list kept a row, which includes the case where both started
        ' empty.
        Return nothingKeptFromList
    End Function
#End Region

End Class
End Namespace
