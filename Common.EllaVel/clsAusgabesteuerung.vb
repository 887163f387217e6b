''' <summary>
''' Turns the "QC.GeoObjectDetail" entry of a feature dictionary into a set of Boolean flags. The
''' text is split on '/', and each recognized token (X, Y, Z or the digits 1 to 6) switches on its
''' flag. All flags start False, and only the constructor sets them.
''' </summary>
Public Class clsAusgabesteuerung

#Region "Properties"
    Protected _Value As String

    Property Value As String
        Get
            Return _Value
        End Get
        Set(value As String)
            _Value = value
        End Set
    End Property

    Protected _Is_X As Boolean
    Property Is_X As Boolean
        Get
            Return _Is_X
        End Get
        Set(value As Boolean)
            _Is_X = value
        End Set
    End Property

    Protected _Is_Y As Boolean
    Property Is_Y As Boolean
        Get
            Return _Is_Y
        End Get
        Set(value As Boolean)
            _Is_Y = value
        End Set
    End Property

    Protected _Is_Z As Boolean
    Property Is_Z As Boolean
        Get
            Return _Is_Z
        End Get
        Set(value As Boolean)
            _Is_Z = value
        End Set
    End Property

    Protected _Is_1 As Boolean
    Property Is_1 As Boolean
        Get
            Return _Is_1
        End Get
        Set(value As Boolean)
            _Is_1 = value
        End Set
    End Property

    Protected _Is_2 As Boolean
    Property Is_2 As Boolean
        Get
            Return _Is_2
        End Get
        Set(value As Boolean)
            _Is_2 = value
        End Set
    End Property

    Protected _Is_3 As Boolean
    Property Is_3 As Boolean
        Get
            Return _Is_3
        End Get
        Set(value As Boolean)
            _Is_3 = value
        End Set
    End Property

    Protected _Is_4 As Boolean
    Property Is_4 As Boolean
        Get
            Return _Is_4
        End Get
        Set(value As Boolean)
            _Is_4 = value
        End Set
    End Property

    Protected _Is_5 As Boolean
    Property Is_5 As Boolean
        Get
            Return _Is_5
        End Get
        Set(value As Boolean)
            _Is_5 = value
        End Set
    End Property

    Protected _Is_6 As Boolean
    Property Is_6 As Boolean
        Get
            Return _Is_6
        End Get
        Set(value As Boolean)
            _Is_6 = value
        End Set
    End Property

#End Region

    Public Sub New(_ImportDictionary As Dictionary(Of String, String))
        Try
            ' A missing key throws, which is caught below. In that case Value stays Nothing and
            ' every flag stays False.
            _Value = _ImportDictionary.Item("QC.GeoObjectDetail")
            Dim Liste() As String
            ' "X/Z/3" gives the tokens X, Z and 3, which set Is_X, Is_Z and Is_3. An empty value
            ' gives one empty token, which sets nothing.
            Liste = _Value.Split("/"c)
            For Each item In Liste
                ' String.Equals compares ordinally and is case-sensitive, so "x" or " X" (with a
                ' space) does not match. Unrecognized tokens are ignored, and repeated tokens only
                ' set the same flag again.
                If String.Equals(item, "X") = True Then
                    Me.Is_X = True
                End If
                If String.Equals(item, "Y") = True Then
                    Me.Is_Y = True
                End If
                If String.Equals(item, "Z") = True Then
                    Me.Is_Z = True
                End If
                If String.Equals(item, "1") = True Then
                    Me.Is_1 = True
                End If
                If String.Equals(item, "2") = True Then
                    Me.Is_2 = True
                End If
                If String.Equals(item, "3") = True Then
                    Me.Is_3 = True
                End If
                If String.Equals(item, "4") = True Then
                    Me.Is_4 = True
                End If
                If String.Equals(item, "5") = True Then
                    Me.Is_5 = True
                End If
                If String.Equals(item, "6") = True Then
                    Me.Is_6 = True
                End If
            Next

        Catch ex As Exception
            Windows.MessageBox.Show(ex.Message, "clsAusgabesteuerung - Sub New()")
        End Try
    End Sub

End Class
