'VW_CMD_ID::
'1::Start->Stop
'2::Type->Device
'3::Start->Pause
'4::Pause->Start 
'5::Change Group 
'6::Go To
'7::Next
'8::Previous
'9::Sequence Start
'10::Sequence Stop
'11::Sequence Pause
'12::Sequence Play
'13::Save Setup
'14::Delete Setup
'15::Add Hot Spot
'16::Delete Hot Spot
'17::Add Control Group
'18::Delete Control Group
'19::Move Video
'20::Copy Video
'21::Delete Video
'22::Lock Camera
'23::UnLock Camera
'24::Add a sequence
'25::Remove a sequence
'26::Create Setup
'27::Delete Setup
<Serializable()> _
Public Class VW_Command
    Public mCmdType As Integer
    Public mCmdID As Integer
    ''' <summary>
    ''' Typed Object so that each command carries its own payload. To serialize a command, that
    ''' payload must be serializable too.
    ''' </summary>
    Public mparams As Object
End Class
'end of videowall modules
