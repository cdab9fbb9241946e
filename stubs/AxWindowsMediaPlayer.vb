' Plain stand-in for the Windows Media Player ActiveX control (AxWMPLib), which Mono lacks; it plays
' nothing, it shows the URL it was given and that it plays it.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AxWMPLib

    Public Class AxWindowsMediaPlayer
        Inherits Label
        Implements ISupportInitialize

        Public Class WMPControls
            Private ReadOnly Lecteur As AxWindowsMediaPlayer

            Friend Sub New(vLecteur As AxWindowsMediaPlayer)
                Lecteur = vLecteur
            End Sub

            Public Sub play()
                Lecteur.Text = "Lecture : " & Lecteur.URL
            End Sub
        End Class

        Private MonURL As String = ""

        Public Sub New()
            Ctlcontrols = New WMPControls(Me)
        End Sub

        ''' <summary>
        ''' The control's saved state: the stand-in has none to restore.
        ''' </summary>
        Public Property OcxState As AxHost.State

        Public ReadOnly Property Ctlcontrols As WMPControls

        Public Property URL As String
            Get
                Return MonURL
            End Get
            Set(value As String)
                MonURL = value
                Text = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
