''' <summary>
''' Steps a user through an ordered WizardStepCollection and keeps the position in _currentStep,
''' which starts at -1 to mean not yet started. On its first call, nextStep only moves onto step 0.
''' On later calls it runs the current step's performStep and advances only if that returns True.
''' previousStep moves back without running anything, and getCurrentStep turns any out-of-range
''' position into Nothing.
''' </summary>
Public Class Wizard
    Private _name As String
    Private _steps As WizardStepCollection
    Private _currentStep As Integer

    Public ReadOnly Property CurrentStep() As Integer
        Get
            Return _currentStep
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Steps() As WizardStepCollection
        Get
            Return _steps
        End Get
        Set(ByVal value As WizardStepCollection)
            _steps = value
        End Set
    End Property

    Public Sub New()
        _name = "SOME WIZARD"
        _steps = New WizardStepCollection
        _currentStep = -1
    End Sub

    Public Function getCurrentStep() As WizardStep
        ' Checks both ends, so -1, or an index left past the end after Steps is replaced, returns
        ' Nothing rather than throwing.
        If Steps.Count > 0 AndAlso _currentStep < Steps.Count AndAlso _currentStep > -1 Then
            Return Steps(_currentStep)
        End If
        Return Nothing
    End Function

    Public Function nextStep() As WizardStep
        ' The first call only enters step 0; it does not run performStep.
        If _currentStep < 0 AndAlso Steps.Count > 0 Then
            _currentStep += 1
            Return getCurrentStep()
        End If

        'do the current step...go next if successful
        If getCurrentStep() IsNot Nothing Then
            If Not getCurrentStep().performStep() Then
                'current step did NOT complete successfully, send it back
                Return getCurrentStep()
            End If

            ' On the last step a successful performStep leaves the position unchanged, and the
            ' method falls through to return Nothing.
            If _currentStep < Steps.Count - 1 Then
                _currentStep += 1
                Return getCurrentStep()
            End If

        Else
            Return getCurrentStep()
        End If

        Return Nothing
    End Function

    Public Function previousStep() As WizardStep
        ' Going back from step 0 or from -1 is refused and returns Nothing.
        If _currentStep > 0 AndAlso Steps.Count > 0 Then
            _currentStep -= 1
            Return getCurrentStep()
        End If

        Return Nothing
    End Function
End Class
