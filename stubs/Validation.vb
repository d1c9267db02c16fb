' Stand-in for the Enterprise Library Validation Application Block: self-validation only.
Imports System.Reflection
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators

Namespace Microsoft.Practices.EnterpriseLibrary.Validation

#Region " Validation "
    ' Runs the <SelfValidation> methods of a <HasSelfValidation> type.
    Public NotInheritable Class Validation
        Public Shared Function Validate(Of T)(target As T) As ValidationResults
            Dim results As New ValidationResults
            Dim type As Type = target.GetType()
            If type.IsDefined(GetType(HasSelfValidationAttribute), True) Then
                For Each m In type.GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                    Dim ps = m.GetParameters()
                    ' Enterprise Library's Validation.Validate also applies attribute and
                    ' configuration validators, while this runs only public instance
                    ' self-validation methods.
                    If m.IsDefined(GetType(SelfValidationAttribute), True) AndAlso ps.Length = 1 AndAlso ps(0).ParameterType Is GetType(ValidationResults) Then
                        m.Invoke(target, {results})
                    End If
                Next
            End If
            Return results
        End Function
    End Class
#End Region

#Region " Results "
    ' The collected results.
    Public Class ValidationResults
        Implements IEnumerable(Of ValidationResult)
        ''' <summary>
        ''' Enterprise Library's ValidationResults also reports IsValid and Count, but here results
        ''' can only be added and enumerated.
        ''' </summary>
        Private ReadOnly _results As New List(Of ValidationResult)

        Public Sub AddResult(result As ValidationResult)
            _results.Add(result)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _results.GetEnumerator()
        End Function
    End Class

    ' One failure and its message.
    Public Class ValidationResult
        Public Sub New(message As String)
            Me.Message = message
        End Sub

        Public ReadOnly Property Message As String
    End Class
#End Region

End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.Validation.Validators
    ' Type has self-validation methods.
    <AttributeUsage(AttributeTargets.Class)>
    Public Class HasSelfValidationAttribute
        Inherits Attribute
    End Class

    ' Method validates its object into the given ValidationResults.
    <AttributeUsage(AttributeTargets.Method)>
    Public Class SelfValidationAttribute
        Inherits Attribute
    End Class
End Namespace
