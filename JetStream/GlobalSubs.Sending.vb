' Pushes button scene masks, third-party bindings and full device configurations from the model
' held in gulfstreamcl out to devices. UpdateSceneMask recomputes the activation and deactivation
' masks of custom-message buttons against a scene and hands the changed buttons to
' UpdateButtonLEDMask, which sends them only while connected and only for captured devices.
' AddThirdPartyToDevice, ThirdPartyExists and RemoveThirdPartyFromDevice maintain a device's
' tpdevice slots of EmberID strings and send the matching binding changes. SendAllDevices and
' SendDevice send settings, button text, masks, scenes, location and events, and both do nothing
' while ReportIn or DiscoveryMode is set.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Collections
Imports JetStream_Lib
Partial Module GlobalSubs
    'Network Delegates
    Delegate Sub SceneFormFill()

    'Network Functions
    Public Sub UpdateSceneMask(ByVal currentscene As Integer)
        ' Rebuilds the scene masks of every custom-message button whose remote ID resolves to a
        ' scene, stores any changed mask on the button, and queues each changed button once.
        ' Buttons that target another scene take that scene's masks, and buttons that target
        ' currentscene take currentscene's masks. Example: a button targeting scene 4 while
        ' currentscene is 2 is compared with getActMask(4) and getDeActMask(4), and if only its
        ' deactivation mask differs it is still queued, once.
        Dim maskfound As Boolean
        Dim currentmask() As Integer = New Integer(127) {}
        Dim othermask() As Integer = New Integer(127) {}
        Dim deactmask() As Integer = New Integer(127) {}
        Dim othersceneid As Integer
        ' Holds the Button objects whose masks changed, and UpdateButtonLEDMask drains it at the
        ' end.
        Dim updatequeue As Queue = New Queue
        'compare the two scenes and update any tap button that uses the regular scene for scene select

        currentmask = getActMask(currentscene)
        ' Both masks of currentscene are fetched once, before the loops, and reused for every
        ' button that targets currentscene.
        deactmask = getDeActMask(currentscene)

        'look through the touchsense buttons first
        For x As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
            ' Empty device slots are skipped, but each button and its tap are read without a null
            ' test, so every buttonList entry and its tap must be set.
            If gulfstreamcl.DeviceList(x) IsNot Nothing Then
                For y As Integer = 0 To gulfstreamcl.DeviceList(x).buttonList.Count - 1
                    ' Reset for each button, it records that the activation check already queued
                    ' this button, so the deactivation check does not queue it a second time.
                    maskfound = False 'already been on list
                    If gulfstreamcl.DeviceList(x).buttonList(y).tap.BtnAction = Button.Action.CustomMSG Then 'only custom
                        ' getSceneID maps the button's RemoteID to a scene index, and values below
                        ' zero leave the button untouched.
                        othersceneid = gulfstreamcl.getSceneID(gulfstreamcl.DeviceList(x).buttonList(y).tap.RemoteID)
                        'Scene Select by number
                        If othersceneid > -1 Then
                            If othersceneid <> currentscene Then 'we want to do all buttons that change scenes
                                'now we just compare the current with the other
                                othermask = getActMask(othersceneid)
                                ' Per the code's own comments, False from compareArrays means the
                                ' masks differ, and the new mask is stored on the button before it
                                ' is queued.
                                If compareArrays(gulfstreamcl.DeviceList(x).buttonList(y).SceneActMask, othermask) = False Then
                                    'different activity masks
                                    gulfstreamcl.DeviceList(x).buttonList(y).SceneActMask = othermask
                                    'add to list
                                    updatequeue.Enqueue(gulfstreamcl.DeviceList(x).buttonList(y))
                                    maskfound = True
                                End If
                                ' othermask is reused to hold the deactivation mask of the same
                                ' target scene.
                                othermask = getDeActMask(othersceneid)
                                If compareArrays(gulfstreamcl.DeviceList(x).buttonList(y).SceneDeActMask, othermask) = False Then
                                    'different activity masks
                                    gulfstreamcl.DeviceList(x).buttonList(y).SceneDeActMask = othermask
                                    ' Queues only if the activation check did not, so a button
                                    ' appears at most once in the queue per call.
                                    If Not maskfound Then updatequeue.Enqueue(gulfstreamcl.DeviceList(x).buttonList(y))
                                End If
                            Else 'the current scene is set to a toggle or go to the current scene? 
                                ' These are the same two checks as above, but they compare against
                                ' currentscene's masks fetched before the loops.
                                If compareArrays(gulfstreamcl.DeviceList(x).buttonList(y).SceneActMask, currentmask) = False Then
                                    'different activity masks
                                    gulfstreamcl.DeviceList(x).buttonList(y).SceneActMask = currentmask
                                    'add to list
                                    updatequeue.Enqueue(gulfstreamcl.DeviceList(x).buttonList(y))
                                    maskfound = True
                                End If
                                If compareArrays(gulfstreamcl.DeviceList(x).buttonList(y).SceneDeActMask, deactmask) = False Then
                                    'different activity masks
                                    gulfstreamcl.DeviceList(x).buttonList(y).SceneDeActMask = deactmask
                                    If Not maskfound Then updatequeue.Enqueue(gulfstreamcl.DeviceList(x).buttonList(y))
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next
        'so we have a queue now to update - update the buttons
        If updatequeue.Count > 0 Then UpdateButtonLEDMask(updatequeue)

    End Sub
    ''' <summary>
    ''' Drains q, which must hold only Button objects, and for each button sends its activation mask
    ''' and then its deactivation mask. This happens only while gulfstreamcl is connected and the
    ''' button's device is captured, and a button dequeued otherwise is dropped unsent. The caller's
    ''' queue is always empty on return.
    ''' </summary>
    Public Sub UpdateButtonLEDMask(ByVal q As Queue)
        Dim buttonindex As Integer
        Dim deviceindex As Integer
        Dim jetbtn As Button
        Dim actmask As String
        Dim deactmask As String
        Dim x As Integer

        Do While q.Count > 0

            ' Dequeue returns Object, so this depends on an implicit narrowing conversion to
            ' Button. The device index comes from the button's own DeviceID and must be a valid
            ' DeviceList index.
            jetbtn = q.Dequeue 'button is in queue
            buttonindex = jetbtn.ID
            deviceindex = jetbtn.DeviceID

            actmask = ""
            deactmask = ""
            For x = 0 To jetbtn.SceneActMask.Length - 1
                actmask = actmask & jetbtn.SceneActMask(x)
            Next
            For x = 0 To jetbtn.SceneDeActMask.Length - 1
                deactmask = deactmask & jetbtn.SceneDeActMask(x)
            Next
            ' And does not short-circuit, so DeviceList(deviceindex) is evaluated even when not
            ' connected.
            If gulfstreamcl.Connected And gulfstreamcl.DeviceList(deviceindex).Captured Then
                gulfstreamcl.SendButton(deviceindex, jetbtn.ID, JetStreamCl.ButtonTypes.ActMask)
                gulfstreamcl.SendButton(deviceindex, jetbtn.ID, JetStreamCl.ButtonTypes.DeActMask)
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Writes into devid's tpdevice slots the EmberID of each third-party device that is flagged
    ''' SendThirdParty and not already listed, starting at slot 0 on every call, and sends each new
    ''' binding when connected and captured. It returns False on reaching a fourth such candidate,
    ''' leaving the first three stored and sent, and returns True otherwise. Example: with
    ''' candidates A, B, C and D, the slots get A, B and C, and the call returns False when it
    ''' reaches D.
    ''' </summary>
    Public Function AddThirdPartyToDevice(ByVal devid As Integer) As Boolean
        Dim tpcount As Integer = 0
        For x As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList(x) IsNot Nothing Then
                If gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.ThirdPartyTP Or gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.ThirdPartyTS Then
                    ' Not binds only to ThirdPartyExists, and And does not short-circuit, so
                    ' ThirdPartyExists runs for every third-party device even when its
                    ' SendThirdParty is False.
                    If gulfstreamcl.DeviceList(x).SendThirdParty And Not ThirdPartyExists(devid, gulfstreamcl.DeviceList(x).EmberID) Then
                        ' Tested before writing, so no entry is ever written past slot index 2.
                        If tpcount = 3 Then Return False
                        ' The slot is filled even when offline, so the local list changes whether
                        ' or not the binding could be sent.
                        gulfstreamcl.DeviceList(devid).tpdevice(tpcount) = gulfstreamcl.DeviceList(x).EmberID
                        tpcount += 1
                        ' AddThirdPartyDevice is passed the DeviceList index x of the third-party
                        ' device, not its EmberID.
                        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(devid).Captured Then
                            'now when a third party device is picked the binding is sent out
                            gulfstreamcl.AddThirdPartyDevice(devid, x)
                        End If
                    End If
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Scans devid's tpdevice slots for an exact match with emberid, skipping empty slots, and
    ''' returns True at the first match or False if none matches.
    ''' </summary>
    Public Function ThirdPartyExists(ByVal devid As Integer, ByVal emberid As String) As Boolean
        For x As Integer = 0 To gulfstreamcl.DeviceList(devid).tpdevice.Length - 1
            If gulfstreamcl.DeviceList(devid).tpdevice Is Nothing Then Return False
            If gulfstreamcl.DeviceList(devid).tpdevice(x) IsNot Nothing Then
                If gulfstreamcl.DeviceList(devid).tpdevice(x) = emberid Then Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' For each filled slot, and only while connected with devid captured, sends the removal of
    ''' that EmberID, clears every slot holding it, and checks whether any other slot is still
    ''' filled. When none is, SendThirdParty is cleared and the Ambient settings are resent.
    ''' Example: with slots A, B and empty, A is removed while B remains, then B is removed with
    ''' nothing left, which clears the flag, and the empty slot is skipped. While offline, no slot
    ''' is cleared.
    ''' </summary>
    Public Sub RemoveThirdPartyFromDevice(ByVal devid As Integer)
        Dim emberid As String
        Dim remains As Boolean
        For x As Integer = 0 To gulfstreamcl.DeviceList(devid).tpdevice.Length - 1
            emberid = gulfstreamcl.DeviceList(devid).tpdevice(x)
            If emberid IsNot Nothing And gulfstreamcl.Connected And gulfstreamcl.DeviceList(devid).Captured Then
                gulfstreamcl.RemoveThirdPartyDevice(devid, emberid)
                remains = False
                ' Clearing every duplicate here makes later outer passes find those slots empty,
                ' so no second removal is sent for the same ID.
                For Y As Integer = 0 To gulfstreamcl.DeviceList(devid).tpdevice.Length - 1
                    If gulfstreamcl.DeviceList(devid).tpdevice(Y) = emberid Then
                        gulfstreamcl.DeviceList(devid).tpdevice(Y) = Nothing
                        'we wont send the sub to all third party devices, only the ones that were removed
                    ElseIf gulfstreamcl.DeviceList(devid).tpdevice(Y) <> Nothing Then
                        ' Any other filled slot keeps the third-party flag set.
                        remains = True 'this is the not equals nothing
                    End If
                Next
                If Not remains Then
                    gulfstreamcl.DeviceList(devid).SendThirdParty = False
                    ' Runs at most once per call, because after the last entry is cleared every
                    ' remaining slot is empty and skipped.
                    gulfstreamcl.SendDevice(devid, JetStreamCl.DeviceTypes.Ambient, False)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resends the configuration of every captured device, but does nothing while ReportIn or
    ''' DiscoveryMode is set, and unlike SendDevice it does not test gulfstreamcl.Connected itself.
    ''' A device takes one of three branches: Type below 7, WirelessTS, or the two third-party
    ''' types, each reached only when the earlier tests fail.
    ''' </summary>
    Public Sub SendAllDevices()
        If Not ReportIn And Not DiscoveryMode Then
            For x As Integer = 0 To gulfstreamcl.DeviceList.Count - 1 'do we capture 's'-yes we capture all devices
                If gulfstreamcl.DeviceList(x) IsNot Nothing Then
                    ' The four device setting kinds go out first, then button data that depends on
                    ' the device type.
                    If gulfstreamcl.DeviceList(x).Captured And gulfstreamcl.DeviceList(x).Type < 7 Then
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.Ambient, False)
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.ShortTimer, False)
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.LongTimer, False)
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.Sonream, False)
                        If gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.DimmerTS Or gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.ContactTS Then   'if it is a touchsense dimmer, send buttons and buttons text
                            ' Covers every button index from ClickFocusFill to SoftOff inclusive,
                            ' so buttonList needs an entry for each.
                            For y As Integer = JetStreamCl.ButtonID.ClickFocusFill To JetStreamCl.ButtonID.SoftOff
                                gulfstreamcl.SendButton(x, y, JetStreamCl.ButtonTypes.Text)
                                ' And does not short-circuit, so Toggle is read for every button.
                                ' Text is sent for all of them, but masks only for toggle
                                ' custom-message buttons.
                                If gulfstreamcl.DeviceList(x).buttonList(y).tap.BtnAction = Button.Action.CustomMSG And gulfstreamcl.DeviceList(x).buttonList(y).tap.Toggle Then    'If the button is a toggle scene command then we send the ActMask
                                    gulfstreamcl.SendButton(x, y, JetStreamCl.ButtonTypes.ActMask)
                                    gulfstreamcl.SendButton(x, y, JetStreamCl.ButtonTypes.DeActMask)
                                End If
                            Next
                        ElseIf gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.ChimeTS Then
                            ' Button 0 is rewritten in the model to DevSCA, aimed at the chime's
                            ' own EmberID, before its text is sent, so these values overwrite
                            ' whatever was stored on it.
                            gulfstreamcl.DeviceList(x).buttonList(0).tap.BtnAction = Button.Action.DevSCA 'touchsense button on the chime class is on all addr - were not using addr
                            gulfstreamcl.DeviceList(x).buttonList(0).tap.RemoteID = gulfstreamcl.DeviceList(x).EmberID
                            gulfstreamcl.SendButton(x, 0, JetStreamCl.ButtonTypes.Text)
                        Else
                            ' Any other type below 7 is handled through button 0 only.
                            gulfstreamcl.SendButton(x, 0, JetStreamCl.ButtonTypes.Text)
                            If gulfstreamcl.DeviceList(x).buttonList(0).tap.BtnAction = Button.Action.CustomMSG And gulfstreamcl.DeviceList(x).buttonList(0).tap.Toggle Then    'If the button is a toggle scene command then we send the ActMask
                                gulfstreamcl.SendButton(x, 0, JetStreamCl.ButtonTypes.ActMask)
                                gulfstreamcl.SendButton(x, 0, JetStreamCl.ButtonTypes.DeActMask)
                            End If
                        End If
                    ElseIf gulfstreamcl.DeviceList(x).Captured And gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.WirelessTS Then
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.Ambient, False)
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.ShortTimer, False)
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.LongTimer, False)
                        gulfstreamcl.SendDevice(x, JetStreamCl.DeviceTypes.Sonream, False)
                        ' Wireless units use the TouchsenseHoldFill to touchsense7 range instead
                        ' of the dimmer range.
                        For y As Integer = JetStreamCl.ButtonID.TouchsenseHoldFill To JetStreamCl.ButtonID.touchsense7
                            gulfstreamcl.SendButton(x, y, JetStreamCl.ButtonTypes.Text)
                            If gulfstreamcl.DeviceList(x).buttonList(y).tap.BtnAction = Button.Action.CustomMSG And gulfstreamcl.DeviceList(x).buttonList(y).tap.Toggle Then    'If the button is a toggle scene command then we send the ActMask
                                gulfstreamcl.SendButton(x, y, JetStreamCl.ButtonTypes.ActMask)
                                gulfstreamcl.SendButton(x, y, JetStreamCl.ButtonTypes.DeActMask)
                            End If
                        Next
                    ElseIf gulfstreamcl.DeviceList(x).Captured And (gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.ThirdPartyTP Or gulfstreamcl.DeviceList(x).Type = JetStreamCl.DevTypes.ThirdPartyTS) Then
                        ' Third-party devices get their four setting kinds through SendThirdParty
                        ' rather than SendDevice.
                        gulfstreamcl.SendThirdParty(x, JetStreamCl.DeviceTypes.Ambient)
                        gulfstreamcl.SendThirdParty(x, JetStreamCl.DeviceTypes.ShortTimer)
                        gulfstreamcl.SendThirdParty(x, JetStreamCl.DeviceTypes.LongTimer)
                        gulfstreamcl.SendThirdParty(x, JetStreamCl.DeviceTypes.Sonream)
                        'We need to send the devices this ID if we are capturing it
                        For y As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
                            If gulfstreamcl.DeviceList(y) IsNot Nothing Then
                                ' Every non-empty device with Type below 7 is bound to third-party
                                ' device x, and the loop does not check that device's Captured
                                ' flag.
                                If gulfstreamcl.DeviceList(y).Type < 7 Then
                                    gulfstreamcl.AddThirdPartyBinding(y, x)
                                End If
                            End If
                        Next
                        'need to cycle through all 35 scenes
                        For y As Integer = 0 To gulfstreamcl.SceneList.Count - 1 '35 scenes
                            ' Called once for each entry in SceneList, by position.
                            gulfstreamcl.SetAsciiSettings(x, y) 'this sends 4 different dav's for each scene
                        Next
                        ' Location and astro data go out only when AstroCalculated is set, while
                        ' daylight-saving settings are sent regardless.
                        If gulfstreamcl.DeviceList(x).location.AstroCalculated Then
                            gulfstreamcl.SetLocation(x)
                            gulfstreamcl.SetAstro(x)
                        End If
                        gulfstreamcl.SetDLSavings(x)
                        ' Only active events are sent, each by its index in eventlist.
                        For y As Integer = 0 To gulfstreamcl.DeviceList(x).eventlist.Count - 1
                            If gulfstreamcl.DeviceList(x).eventlist(y).Active Then
                                gulfstreamcl.SendEvent(x, y)
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sends one device's configuration, gated on a connection, a captured device, and neither
    ''' ReportIn nor DiscoveryMode being set. Types below 9 get the four setting kinds plus button
    ''' data by type, and the two third-party types get the same settings, bindings, scenes,
    ''' location and events as in SendAllDevices. A type below 9 that matches none of the listed
    ''' button types still gets the four settings but no buttons.
    ''' </summary>
    Public Sub SendDevice(ByVal id As Integer) 'Used when saving a device or Refreshing all Devices
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured And Not ReportIn And Not DiscoveryMode Then
            If gulfstreamcl.DeviceList(id).Type < 9 Then 'Not for Chime, Feedback or thirdparty
                gulfstreamcl.SendDevice(id, JetStreamCl.DeviceTypes.Ambient, False)
                gulfstreamcl.SendDevice(id, JetStreamCl.DeviceTypes.ShortTimer, False)
                gulfstreamcl.SendDevice(id, JetStreamCl.DeviceTypes.LongTimer, False)
                gulfstreamcl.SendDevice(id, JetStreamCl.DeviceTypes.Sonream, False)
                If gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.DimmerTS Or gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.ContactTS Then
                    For x As Integer = JetStreamCl.ButtonID.ClickFocusFill To JetStreamCl.ButtonID.SoftOff
                        gulfstreamcl.SendButton(id, x, JetStreamCl.ButtonTypes.Text)
                        If gulfstreamcl.DeviceList(id).buttonList(x).tap.BtnAction = Button.Action.CustomMSG And gulfstreamcl.DeviceList(id).buttonList(x).tap.Toggle Then    'If the button is a toggle scene command then we send the ActMask
                            gulfstreamcl.SendButton(id, x, JetStreamCl.ButtonTypes.ActMask)
                            gulfstreamcl.SendButton(id, x, JetStreamCl.ButtonTypes.DeActMask)
                        End If
                    Next
                ElseIf gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.ChimeTS Then
                    ' As in SendAllDevices, the model's button 0 is overwritten before its text is
                    ' sent.
                    gulfstreamcl.DeviceList(id).buttonList(0).tap.BtnAction = Button.Action.DevSCA 'touchsense button on the chime class is on all addr - were not using addr
                    gulfstreamcl.DeviceList(id).buttonList(0).tap.RemoteID = gulfstreamcl.DeviceList(id).EmberID
                    gulfstreamcl.SendButton(id, 0, JetStreamCl.ButtonTypes.Text)
                ElseIf gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.WirelessTS Then
                    ' Mirrors the WirelessTS branch of SendAllDevices, with the same button range.
                    For x As Integer = JetStreamCl.ButtonID.TouchsenseHoldFill To JetStreamCl.ButtonID.touchsense7
                        gulfstreamcl.SendButton(id, x, JetStreamCl.ButtonTypes.Text)
                        If gulfstreamcl.DeviceList(id).buttonList(x).tap.BtnAction = Button.Action.CustomMSG And gulfstreamcl.DeviceList(id).buttonList(x).tap.Toggle Then    'If the button is a toggle scene command then we send the ActMask
                            gulfstreamcl.SendButton(id, x, JetStreamCl.ButtonTypes.ActMask)
                            gulfstreamcl.SendButton(id, x, JetStreamCl.ButtonTypes.DeActMask)
                        End If
                    Next
                ElseIf gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.Disable Or gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.ContactNC Then
                    ' Disable and ContactNC devices send only button 0, plus its masks when it is
                    ' a toggle custom-message button.
                    gulfstreamcl.SendButton(id, 0, JetStreamCl.ButtonTypes.Text)
                    If gulfstreamcl.DeviceList(id).buttonList(0).tap.BtnAction = Button.Action.CustomMSG And gulfstreamcl.DeviceList(id).buttonList(0).tap.Toggle Then    'If the button is a toggle scene command then we send the ActMask
                        gulfstreamcl.SendButton(id, 0, JetStreamCl.ButtonTypes.ActMask)
                        gulfstreamcl.SendButton(id, 0, JetStreamCl.ButtonTypes.DeActMask)
                    End If
                End If
            ElseIf gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.ThirdPartyTP Or gulfstreamcl.DeviceList(id).Type = JetStreamCl.DevTypes.ThirdPartyTS Then
                ' Sent through SendThirdParty, as in SendAllDevices, before the bindings are made.
                gulfstreamcl.SendThirdParty(id, JetStreamCl.DeviceTypes.Ambient)
                gulfstreamcl.SendThirdParty(id, JetStreamCl.DeviceTypes.ShortTimer)
                gulfstreamcl.SendThirdParty(id, JetStreamCl.DeviceTypes.LongTimer)
                gulfstreamcl.SendThirdParty(id, JetStreamCl.DeviceTypes.Sonream)
                'We need to send the devices this ID if we are capturing it
                For x As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
                    ' Empty DeviceList slots are skipped, and the other devices' Captured flags
                    ' are not checked.
                    If gulfstreamcl.DeviceList(x) IsNot Nothing Then
                        If gulfstreamcl.DeviceList(x).Type < 7 Then
                            gulfstreamcl.AddThirdPartyBinding(x, id) 'this one gets bound to all other devices below type 7
                            'this one needs 3 bindings
                        End If
                    End If
                Next
                'need to cycle through all 35 scenes
                For x As Integer = 0 To gulfstreamcl.SceneList.Count - 1 '35 scenes
                    ' Called once per SceneList entry, by position.
                    gulfstreamcl.SetAsciiSettings(id, x) 'this sends 4 different dav's for each scene
                Next
                If gulfstreamcl.DeviceList(id).location.AstroCalculated Then
                    gulfstreamcl.SetLocation(id)
                    gulfstreamcl.SetAstro(id)
                End If
                ' Sent even when AstroCalculated is False.
                gulfstreamcl.SetDLSavings(id)
                For x As Integer = 0 To gulfstreamcl.DeviceList(id).eventlist.Count - 1
                    ' Only active events are sent, by their index in this device's eventlist.
                    If gulfstreamcl.DeviceList(id).eventlist(x).Active Then
                        gulfstreamcl.SendEvent(id, x)
                    End If
                Next
            End If
        End If
    End Sub
End Module
