' Stand-in for SpeechLib, the interop library of the Windows Speech API (SAPI), which no package
' registry serves. It holds only the members that Text Viewer calls and hands on to System.Speech's
' SpeechSynthesizer: speaking a text with an installed voice, to the speakers or to a wave file.
Imports System.IO
Imports System.Speech.AudioFormat
Imports System.Speech.Synthesis
Imports System.Threading.Tasks

Namespace SpeechLib

    Public Enum SpeechRunState
        SRSEDone
        SRSEIsSpeaking
    End Enum

    Public Enum SpeechVoiceSpeakFlags
        SVSFlagsAsync
    End Enum

    Public Enum SpeechAudioFormatType
        SAFT22kHz16BitMono
    End Enum

    Public Enum SpeechStreamFileMode
        SSFMCreateForWrite
    End Enum

    ''' <summary>
    ''' An installed voice.
    ''' </summary>
    Public Class SpObjectToken
        Private ReadOnly VoiceName As String

        Friend Sub New(ByVal name As String)
            VoiceName = name
        End Sub

        Public Function GetDescription() As String
            Return VoiceName
        End Function
    End Class

    Public Class SpVoiceStatus
        Public ReadOnly Property RunningState As SpeechRunState

        Friend Sub New(ByVal state As SpeechRunState)
            RunningState = state
        End Sub
    End Class

    Public Class SpVoice
        Private ReadOnly Synthesizer As New SpeechSynthesizer
        ' Texts are spoken one after another on a worker thread: SpeechSynthesizer posts the events
        ' of an asynchronous speech to the thread that made it, which WaitUntilDone would block.
        Private Speaking As Task = Task.CompletedTask

        Public ReadOnly Property Status As SpVoiceStatus
            Get
                Return New SpVoiceStatus(If(Synthesizer.State = SynthesizerState.Speaking, SpeechRunState.SRSEIsSpeaking, SpeechRunState.SRSEDone))
            End Get
        End Property

        Public WriteOnly Property Voice As SpObjectToken
            Set(ByVal value As SpObjectToken)
                Synthesizer.SelectVoice(value.GetDescription())
            End Set
        End Property

        ''' <summary>
        ''' Every enabled voice, in the order they are installed; the callers ask for no attribute.
        ''' </summary>
        Public Function GetVoices(ByVal requiredAttributes As String, ByVal optionalAttributes As String) As List(Of SpObjectToken)
            Return Synthesizer.GetInstalledVoices().Where(Function(Installed) Installed.Enabled).Select(Function(Installed) New SpObjectToken(Installed.VoiceInfo.Name)).ToList()
        End Function

        ''' <summary>
        ''' A wave file to speak into, or Nothing for the speakers.
        ''' </summary>
        Public WriteOnly Property AudioOutputStream As SpFileStream
            Set(ByVal value As SpFileStream)
                If value Is Nothing Then
                    Synthesizer.SetOutputToDefaultAudioDevice()
                Else
                    Synthesizer.SetOutputToAudioStream(value.BaseStream, value.Format.Info)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Queues the text and returns at once, as SVSFlagsAsync asks; it is the one flag the callers give.
        ''' </summary>
        Public Sub Speak(ByVal text As String, ByVal flags As SpeechVoiceSpeakFlags)
            Speaking = Speaking.ContinueWith(Sub(Previous) Synthesizer.Speak(text))
        End Sub

        ''' <summary>
        ''' Waits for the queued texts to be spoken; -1 waits as long as it takes.
        ''' </summary>
        Public Function WaitUntilDone(ByVal msTimeout As Integer) As Boolean
            Return Speaking.Wait(msTimeout)
        End Function

        Public Sub Pause()
            Synthesizer.Pause()
        End Sub

        Public Sub [Resume]()
            Synthesizer.Resume()
        End Sub
    End Class

    Public Class SpAudioFormat
        Public Property Type As SpeechAudioFormatType

        ''' <summary>
        ''' 22 kHz, 16-bit mono: SAFT22kHz16BitMono, the one type the callers ask for.
        ''' </summary>
        Friend ReadOnly Property Info As SpeechAudioFormatInfo
            Get
                Return New SpeechAudioFormatInfo(22050, AudioBitsPerSample.Sixteen, AudioChannel.Mono)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A wave file: the voice writes the samples, and Close puts the header before them.
    ''' </summary>
    Public Class SpFileStream
        Private Const HeaderLength As Integer = 44
        Public ReadOnly Property Format As New SpAudioFormat
        Friend BaseStream As FileStream

        Public Sub Open(ByVal fileName As String, ByVal mode As SpeechStreamFileMode, ByVal doEvents As Boolean)
            BaseStream = New FileStream(fileName, System.IO.FileMode.Create)
            BaseStream.Write(New Byte(HeaderLength - 1) {}, 0, HeaderLength)
        End Sub

        Public Sub Close()
            Dim Info As SpeechAudioFormatInfo = Format.Info
            Dim DataLength As Integer = CInt(BaseStream.Length) - HeaderLength
            BaseStream.Position = 0
            Using Writer As New BinaryWriter(BaseStream)
                Writer.Write("RIFF".ToCharArray())
                Writer.Write(HeaderLength - 8 + DataLength)
                Writer.Write("WAVEfmt ".ToCharArray())
                Writer.Write(16)
                Writer.Write(CShort(1)) ' PCM
                Writer.Write(CShort(Info.ChannelCount))
                Writer.Write(Info.SamplesPerSecond)
                Writer.Write(Info.AverageBytesPerSecond)
                Writer.Write(CShort(Info.BlockAlign))
                Writer.Write(CShort(Info.BitsPerSample))
                Writer.Write("data".ToCharArray())
                Writer.Write(DataLength)
            End Using
        End Sub
    End Class

End Namespace
