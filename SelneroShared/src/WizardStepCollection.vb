''' <summary>
''' Mostly just the same as WhatsNewItemCollection but I just copied and pasted
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class WizardStepCollection
    Implements ICollection

    Public CollectionName As String

    Private wizardStepArray As ArrayList

    Default Public ReadOnly Property Item(ByVal index As Integer) As WizardStep
        Get
            ' The cast throws if an element is not a WizardStep, and an index outside 0 to Count -
            ' 1 throws from the ArrayList.
            Return DirectCast(Me.wizardStepArray(index), WizardStep)
        End Get
    End Property

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Me.wizardStepArray.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return Me.wizardStepArray.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.wizardStepArray.GetEnumerator()
    End Function

    Public Function Add(ByVal newWizardStep As WizardStep) As Integer
        Me.wizardStepArray.Add(newWizardStep)
        ' The value returned is the count after adding, so the new step's index is this value
        ' minus 1. For example, the third step added returns 3 and sits at index 2.
        Return Me.wizardStepArray.Count
    End Function

    Public Sub Remove(ByVal index As Integer)
        ' Indexes that are negative or at least Count, such as -1 or Count itself, return without
        ' changing the list.
        If index > Count - 1 Or index < 0 Then
            Return
        End If

        Me.wizardStepArray.RemoveAt(index)
    End Sub

    Public Sub Remove(ByVal wizardStepToRemove As WizardStep)
        ' Only the first step equal to the argument is removed; a step that is not present is
        ' ignored.
        wizardStepArray.Remove(wizardStepToRemove)
    End Sub

    Public Sub New()
        MyBase.New()
        ' The list is created here so that Add, Count and enumeration work as soon as the
        ' collection is constructed.
        Me.wizardStepArray = New ArrayList
    End Sub

End Class
