Imports System.ComponentModel
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>Audio: the audio requests, voice messages, and the player and engine on a machine with no audio device.</summary>
<Collection("VkApi")>
Public Class AudioTests
    Public Sub New()
        MyJsonConvert.Init()
    End Sub

    <Fact>
    Public Async Function RecommendationsAskAboutTheTrackAndAddNamesIt() As Task
        Using server As New VkServer
            server.Answer("audio.getRecommendations", "{""response"":{""count"":1,""items"":[{""id"":8,""owner_id"":5,""artist"":""A"",""title"":""B""}]}}")
            server.Answer("audio.add", "{""response"":77}")

            Dim list = Await ApiClient.CurrentClient.Audio.GetRecommendations(target_audio:="5_7")
            Await ApiClient.CurrentClient.Audio.Add("8", "5")

            Assert.Equal("A - B", list.items.Single().full_title)
            Assert.Equal("5_7", server.Form("audio.getRecommendations")("target_audio"))
            Dim add = server.Form("audio.add")
            Assert.Equal("8", add("audio_id"))
            Assert.Equal("5", add("owner_id"))
        End Using
    End Function

    <Fact>
    Public Async Function AVoiceMessageIsUploadedSavedAndAttached() As Task
        Dim file = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "OggS-voice")
        Using server As New VkServer
            server.Answer("docs.getMessagesUploadServer", "{""response"":{""upload_url"":""" & server.Url & "/upload""}}")
            server.Answer("/upload", "{""file"":""f|1""}")
            server.Answer("docs.save", "{""response"":[{""id"":9,""owner_id"":3}]}")
            server.Answer("messages.send", "{""response"":600}")

            Dim reply = Await ApiClient.CurrentClient.Messages.Send("peer_id=5", "", "photo1_2", "", "", file)

            Assert.Equal(600, CInt(reply))
            Assert.Equal("audio_message", server.Form("docs.getMessagesUploadServer")("type"))
            Assert.Contains("OggS-voice", server.Requests.Single(Function(r) r.Key = "/upload").Value)
            Assert.Equal("f|1", server.Form("docs.save")("file"))
            Assert.Equal("photo1_2,doc3_9", server.Form("messages.send")("attachment"))
        End Using
        IO.File.Delete(file)
    End Function

    <Fact>
    Public Async Function AVoiceMessageThatCannotBeUploadedIsNotSent() As Task
        Using server As New VkServer
            server.Answer("docs.getMessagesUploadServer", "{""response"":{""upload_url"":""" & server.Url & "/upload""}}")
            server.Answer("/upload", "{""error"":""bad file""}")

            Dim file = IO.Path.GetTempFileName()
            Dim reply = Await ApiClient.CurrentClient.Messages.Send("peer_id=5", "текст", "", "", "", file)
            IO.File.Delete(file)

            Assert.Null(reply)
            Assert.DoesNotContain(server.Requests, Function(r) r.Key = "messages.send" OrElse r.Key = "docs.save")
        End Using
    End Function

    <Fact>
    Public Sub WithNoDeviceTheEngineStillComesAndStaysStopped()
        Dim engine = Sample_BASS.BassEngine.Init(Nothing)
        Dim changes As New List(Of String)
        AddHandler engine.PropertyChanged, Sub(s, e) changes.Add(e.PropertyName)

        engine.OpenFile("voice.ogg")
        engine.Play()

        Assert.False(engine.IsPlaying)
        Assert.Null(engine.WaveformData)
        Assert.Contains("IsPlaying", changes)
    End Sub

    <Fact>
    Public Sub ThePlayerGoesRoundTheListBothWays()
        Dim tracks = {New audio With {.id = 1}, New audio With {.id = 2}, New audio With {.id = 3}}
        Dim player As New BassPlayer(tracks, Sample_BASS.BassEngine.Init(Nothing)) With {.Index = 2}
        Dim changes As New List(Of String)
        AddHandler player.PropertyChanged, Sub(s, e) changes.Add(e.PropertyName)

        player.NextTrack(False, True)
        Assert.Equal(1, player.Current.id)
        player.PreviousTrack(False, True)
        Assert.Equal(3, player.Current.id)
        player.NextTrack(True, True)
        Assert.InRange(player.Index, 0, 2)
        Assert.Equal({"Current", "Current", "Current"}, changes)
    End Sub
End Class
