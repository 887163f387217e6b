' Holds two ordered lists of point names for a contour point type: an execution order and the
' mandatory points. Only type "BA" is known. For it, the constructor fills both lists with the
' same four names, matching the shared BA_ properties. The parameterless constructor and any other
' type leave both lists empty.
Imports IppDMSServiceLibrary
Imports System.Windows

Imports PCDLRN

Imports Common.CommonEnumerations
Imports Common.Math
Imports Common.Helper
Imports Common.ProcessThePPCommands.ProcessThePPCommands
Imports Common.ProcessIPDFile.ProcessIPDFile
Imports Common.PCDWrapper


Namespace ProcessINSFile

    Public Class KONTOURPOINTS


        ''' <summary>
        ''' Start as empty arrays, not Nothing, so callers can loop over them without a null check.
        ''' </summary>
        Protected _ExecutionOrder As String() = New String() {}
        Protected _MandatoryPoints As String() = New String() {}

        Public Sub New()
        End Sub

        Public Sub New(sType As String)
            Try
                Select Case sType
                    Case "BA"
                        Me.ExecutionOrder = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2"}
                        Me.MandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2"}
                    Case Else
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ClsKontourpointsDefinition - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Declared with no As clause, so these are typed Object. They are separate arrays from
        ''' those the constructor creates, so changing one does not affect the other.
        ''' </summary>
        Public Shared ReadOnly Property BA_ExecutionOrder = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2"}
        Public Shared ReadOnly Property BA_MandatoryPoints = New String() {"TELRILIN_PRE_PROBING_PT1", "TELRILIN_PRE_PROBING_PT2", "TELRILIN_FORM_PT1", "TELRILIN_FORM_PT2"}

        Public Property ExecutionOrder As String()
            Get
                Return _ExecutionOrder
            End Get
            Set(value As String())
                _ExecutionOrder = value
            End Set
        End Property

        Public Property MandatoryPoints As String()
            Get
                Return _MandatoryPoints
            End Get
            Set(value As String())
                _MandatoryPoints = value
            End Set
        End Property

    End Class

End Namespace
