' Describes one wizard step: display text, a name and an arbitrary data payload. The parameterless
' constructor sets placeholder text and a placeholder name, and the other two constructors chain
' through it before overwriting them. performStep is Overridable, and the base version returns
' False, so Wizard.nextStep never advances past a step of exactly this type.
Option Strict On

Public Class WizardStep
    Private _stepName As String
    Private _stepText As String
    Private _stepData As Object

    Public Property StepData() As Object
        Get
            Return _stepData
        End Get
        Set(ByVal value As Object)
            _stepData = value
        End Set
    End Property

    Public Property StepName() As String
        Get
            Return _stepName
        End Get
        Set(ByVal value As String)
            _stepName = value
        End Set
    End Property

    Public Property StepText() As String
        Get
            Return _stepText
        End Get
        Set(ByVal value As String)
            _stepText = value
        End Set
    End Property

    Public Sub New(ByVal stepText As String)
        Me.New()
        Me.StepText = stepText
    End Sub

    Public Sub New(ByVal stepText As String, ByVal stepName As String)
        Me.New(stepText:=stepText)
        Me.StepName = stepName
    End Sub

    Public Sub New()
        Me.StepText = "SOME STEP TEXT"
        Me.StepName = "SOME STEP NAME"
    End Sub

    Public Overridable Function performStep() As Boolean
        Return False
    End Function
End Class
