' Holds one CSV feature together with a clsSchreibePrehitRetract built from that same feature, so
' both travel as one serializable object.
Imports Common.ProcessINSFile.ProcessINSFile

Namespace NS_WritePCDCommandsFromOPR

    <Serializable()>
    Public Class clsSchreibeNachPCD

        Private _CSVFeature As ClsCSVFeature
        Private _PrehitRetract As clsSchreibePrehitRetract

        ''' <summary>
        ''' Leaves CSVFeature and PrehitRetract as Nothing; callers fill them through the
        ''' properties.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal _CSVFeature As ClsCSVFeature)

            Try
                ' Assigned first because the next line builds PrehitRetract from this property,
                ' not from the parameter.
                Me.CSVFeature = _CSVFeature
                Me.PrehitRetract = New clsSchreibePrehitRetract(Me.CSVFeature)
            Catch ex As Exception
                ' The error is shown in a message box and not rethrown, so the new object can come
                ' back with PrehitRetract still Nothing.
                System.Windows.Forms.MessageBox.Show(ex.Message, String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} - {1}", "clsSchreibeNachPCD", "Sub New()"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
            End Try

        End Sub

        Public Property CSVFeature() As ClsCSVFeature
            Get
                Return Me._CSVFeature
            End Get
            Set(ByVal Value As ClsCSVFeature)
                Me._CSVFeature = Value
            End Set
        End Property

        Public Property PrehitRetract() As clsSchreibePrehitRetract
            Get
                Return Me._PrehitRetract
            End Get
            Set(ByVal Value As clsSchreibePrehitRetract)
                Me._PrehitRetract = Value
            End Set
        End Property

    End Class
End Namespace
