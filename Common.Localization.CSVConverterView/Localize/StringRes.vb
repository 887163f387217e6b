' Holds culture-specific string resources in RESX files kept in the user's roaming
' application-data folder, one file each for de-DE, en-GB and cs-CZ. The default constructor makes
' sure that folder exists and calls Make_ResX for each of the three languages. It then puts itself
' in place of any StringRes already registered as the WPF resource "AppStringRes". Read_ResX later
' looks up a single key in the file for the requested language.
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports System.Windows.Forms
Imports WPFApp = System.Windows.Application

Namespace Localize

    Partial Public Class StringRes

        ''' <summary>
        ''' The folder is the roaming application-data path plus the WinForms company and product
        ''' names. Every RESX path below is built from it, and these field initializers run before
        ''' either constructor body.
        ''' </summary>
        Private ReadOnly DI As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" &
                                                 Application.CompanyName & "\" &
                                                 Application.ProductName)


        Private ReadOnly MakeRESX_de As String = DI.FullName & "\CSVKonverter.de-DE.resx"

        Private ReadOnly MakeRESX_gb As String = DI.FullName & "\CSVKonverter.en-GB.resx"

        Private ReadOnly MakeRESX_cz As String = DI.FullName & "\CSVKonverter.cs-CZ.resx"

        ''' <summary>
        ''' The Read paths name the same files as the MakeRESX paths.
        ''' </summary>
        Private ReadOnly ReadRESX_de As String = DI.FullName & "\CSVKonverter.de-DE.resx"

        Private ReadOnly ReadRESX_gb As String = DI.FullName & "\CSVKonverter.en-GB.resx"

        Private ReadOnly ReadRESX_cz As String = DI.FullName & "\CSVKonverter.cs-CZ.resx"

        Private _rkInstall As Microsoft.Win32.RegistryKey

        Protected Property RkInstall As Microsoft.Win32.RegistryKey
            Get
                Return _rkInstall
            End Get
            Set
                _rkInstall = Value
            End Set
        End Property

        Public Function Read_ResX(language As String, key As String) As String
            Dim rr As ResXResourceReader

            ' Any language code not listed, such as "fr", falls back to the en-GB file.
            Select Case language
                Case "de"
                    rr = New ResXResourceReader(ReadRESX_de)
                Case "gb", "en"
                    rr = New ResXResourceReader(ReadRESX_gb)
                Case "cz", "cs"
                    rr = New ResXResourceReader(ReadRESX_cz)
                Case Else
                    rr = New ResXResourceReader(ReadRESX_gb)
            End Select

            ' The scan is linear and the first entry whose key text equals key wins. The reader is
            ' closed on both the found and the not-found path, and a missing key returns an empty
            ' string.
            For Each d As DictionaryEntry In rr
                If d.Key.ToString = key Then
                    Dim s As String = d.Value.ToString
                    rr.Close()
                    Return s
                End If
            Next

            rr.Close()
            Return ""
        End Function

        Public Sub New()

            If Not DI.Exists Then
                DI.Create()
            End If

            Make_ResX("de")
            Make_ResX("gb")
            Make_ResX("cz")

            ' The resource is replaced only inside a running WPF application that already holds an
            ' AppStringRes of this type.
            If WPFApp.Current IsNot Nothing Then
                Dim res As Object
                res = WPFApp.Current.TryFindResource("AppStringRes")
                If res IsNot Nothing Then
                    If TypeOf res Is StringRes Then
                        WPFApp.Current.Resources("AppStringRes") = Me
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' This overload only stores the registry key. It neither creates the folder nor calls
        ''' Make_ResX.
        ''' </summary>
        Public Sub New(rkInstall As Microsoft.Win32.RegistryKey)
            _rkInstall = rkInstall
        End Sub

    End Class


End Namespace
