Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports IVM_Commn.NS_Videowall
Imports Xunit

Public Class IVMCommnNSVideowallTests
    ''' <summary>
    ''' Only the slot and name vary. The other fields are fixed so that the expected group line
    ''' below can spell them out. The password set here does not appear in that line: the fields
    ''' after the index 3 are empty.
    ''' </summary>
    Private Shared Function Cam(ByVal slot As String, ByVal name As String) As camRecIVM
        Dim rec As New camRecIVM()
        rec.mSLOT_NUM = slot
        rec.mVZ_NAME = "nvr1"
        rec.mVZ_IPADDR = "127.0.0.1"
        rec.mCAMERA_NAME = name
        rec.mCAMERA_INDEX = "3"
        rec.mVZ_USER_PASSWD = "secret"
        Return rec
    End Function

    ''' <summary>
    ''' A four-slot 2x2 group named Lobby, with cameras in slots 0 and 1 and slots 2 and 3 left
    ''' empty.
    ''' </summary>
    Private Shared Function Lobby() As camGrpRecIVM
        Dim grp As New camGrpRecIVM()
        grp.mCAMERA_GROUP_NAME = "Lobby"
        grp.mTOTAL_SLOTS = "4"
        grp.mCAMERA_LAYOUT = "2x2"
        grp.addCameraToGroup(Cam("0", "Door"), "0")
        grp.addCameraToGroup(Cam("1", "Desk"), "1")
        Return grp
    End Function

    <Fact>
    Public Sub CameraGroupKeepsItsSlotsAndWritesItsLine()
        Dim grp = Lobby()
        ' A camera added to a filled slot is refused (its message box is closed) and not counted.
        Using closer As New System.Windows.Forms.Timer With {.Interval = 50}
            ' The timer ticks while the message box runs its modal loop. Each tick closes every
            ' modal form, so the refusal message is dismissed instead of blocking the test.
            AddHandler closer.Tick, Sub() Array.ForEach(System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Where(Function(f) f.Modal).ToArray(), Sub(f) f.Close())
            closer.Start()
            grp.addCameraToGroup(Cam("1", "Hall"), "1")
        End Using
        ' The count stays at 2 and slot 1 still holds Desk, so the duplicate was neither added nor
        ' swapped in.
        Assert.Equal(2S, grp.mNUM_CAMERAS)
        Assert.Equal(2S, grp.getNumSlotsFilled())
        Assert.Equal("Desk", grp.getCameraDetailsBySlotNumAsString("1").mCAMERA_NAME)
        ' The string slot "1" and the Short position 1 reach the same record.
        Assert.Equal("Desk", grp.getCameraDetailsBySlotNumAsPosition(1S).mCAMERA_NAME)
        ' The line holds name, camera count, total slots, layout and an empty field, then "~" and
        ' each camera as pipe-separated fields padded with empty ones.
        Assert.Equal("Lobby,2,4,2x2,,~0|nvr1|127.0.0.1|Door|3||||||||1|nvr1|127.0.0.1|Desk|3||||||||", grp.constructCameraGroupLine())

        ' After slot 0 is removed, the count drops to 1 and looking up that slot returns Nothing.
        grp.removeCameraFromGroup("0")
        Assert.Equal(1S, grp.mNUM_CAMERAS)
        Assert.Null(grp.getCameraDetailsBySlotNumAsString("0"))
    End Sub

    <Fact>
    Public Sub SequenceHoldsEachViewOnceInNameOrderAndSurvivesSerialization()
        ' A sequence named Night for monitor 2.
        Dim seq As New ZSequenceIVM("Night", 2)
        Dim yard = Lobby()
        yard.mCAMERA_GROUP_NAME = "Yard"
        ' Yard is added first with dwell 30 and Lobby second with 10. The lookup still returns the
        ' keys in name order: Lobby, then Yard.
        seq.AddView(yard, 30)
        seq.AddView(Lobby(), 10)
        Dim cmd As New VW_Command()
        cmd.mCmdID = 24  ' add a sequence
        cmd.mparams = seq

        ' A BinaryFormatter round trip of the command shows that the sequence and the group
        ' records nested in it survive, down to a camera's name.
        Dim buf As New MemoryStream()
        Dim fmt As New BinaryFormatter()
        fmt.Serialize(buf, cmd)
        buf.Position = 0
        Dim got = CType(CType(fmt.Deserialize(buf), VW_Command).mparams, ZSequenceIVM)
        Assert.Equal("Night", got.getSequenceName())
        Assert.Equal(2, got.getMonitorID())
        Dim views = got.getViewsDwellTimesLookup()
        Assert.Equal({"Lobby", "Yard"}, views.Keys.Cast(Of String).ToArray())
        Assert.Equal(30, CType(views("Yard"), ViewsDwellTimesStructIVM).dwellTime)
        Assert.Equal("Desk", CType(views("Yard"), ViewsDwellTimesStructIVM).grpRec.getCameraDetailsBySlotNumAsString("1").mCAMERA_NAME)
        ' Views are removed by group name, leaving one.
        got.RemoveView("Yard")
        Assert.Equal(1, got.getNumViews())
    End Sub
End Class
