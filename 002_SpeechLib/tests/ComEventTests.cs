/*
 * Builds each event family's provider directly over a connection-point source, adds handlers
 * through the _Event interface, raises events by name and compares what the handlers wrote, in
 * call order, with expected strings. In most of the seven tests, removing the first handler is
 * followed by a second raise that only the other handler hears. The ADO connection test also
 * checks that a value a handler writes to a ref parameter comes back in the argument array. The
 * phone test checks that disposing the provider silences every remaining handler.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using ComEventSource;
using Xunit;

/// <summary>
/// Each event family: a handler added through the _Event interface of a COM object reaches its
/// provider, which advises a sink on the object's connection point; the stand-in source raises the
/// event on every sink. Two handlers are added so that removing one leaves the connection point in
/// use.
/// </summary>
public class ComEventTests
{
	/// <summary>
	/// xUnit creates a new test class instance for each Fact, so every test gets its own source and
	/// its own heard list.
	/// </summary>
	readonly ConnectionPointSource source = new ConnectionPointSource();
	/// <summary>
	/// Handlers append here, so the list order is the order in which they were called.
	/// </summary>
	readonly List<string> heard = new List<string>();

	/// <summary>The provider as the runtime creates it for a COM object's _Event interface.</summary>
	TEvent Events<TEvent>()
	{
		// The attribute is read from the _Event interface type, as the runtime does for a COM
		// object. Indexing [0] throws if the interface lacks the attribute.
		ComEventInterfaceAttribute attribute = (ComEventInterfaceAttribute)typeof(TEvent).GetCustomAttributes(typeof(ComEventInterfaceAttribute), false)[0];
		// The providers are internal sealed, so a NonPublic binding is needed to reach their
		// constructors. The source is passed as the provider's single constructor argument.
		return (TEvent)Activator.CreateInstance(attribute.EventProvider, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { source }, null);
	}

	/// <summary>
	/// The list is cleared first, so each check sees only this raise. When no expected strings are
	/// given, the check passes only if no handler ran.
	/// </summary>
	void RaiseAndExpect(string eventName, object[] args, params string[] expected)
	{
		heard.Clear();
		source.Raise(eventName, args);
		Assert.Equal(expected, heard);
	}

	[Fact]
	public void Speech_voice_events_reach_their_handlers()
	{
		SpeechLib._ISpeechVoiceEvents_Event voice = Events<SpeechLib._ISpeechVoiceEvents_Event>();
		// The first handler is kept in a variable because only that same delegate can be removed
		// later; a new lambda with the same body would not match.
		SpeechLib._ISpeechVoiceEvents_WordEventHandler first = (stream, position, start, length) => heard.Add("first " + stream + " " + start + " " + length);
		voice.Word += first;
		voice.Word += (stream, position, start, length) => heard.Add("second");
		// Raising Word with 1, null, 4, 5 gives "first 1 4 5", followed by "second" in the order
		// the handlers were added.
		RaiseAndExpect("Word", new object[] { 1, null, 4, 5 }, "first 1 4 5", "second");
		// Removing one handler leaves the other one subscribed.
		voice.Word -= first;
		RaiseAndExpect("Word", new object[] { 1, null, 4, 5 }, "second");
	}

	[Fact]
	public void Speech_recognition_events_reach_their_handlers()
	{
		SpeechLib._ISpeechRecoContextEvents_Event reco = Events<SpeechLib._ISpeechRecoContextEvents_Event>();
		// The handler records the enum name: SRTEmulated (2) appears as "first SRTEmulated".
		SpeechLib._ISpeechRecoContextEvents_RecognitionEventHandler first = (stream, position, type, result) => heard.Add("first " + type);
		reco.Recognition += first;
		reco.Recognition += (stream, position, type, result) => heard.Add("second");
		RaiseAndExpect("Recognition", new object[] { 1, null, SpeechLib.SpeechRecognitionType.SRTEmulated, null }, "first SRTEmulated", "second");
		reco.Recognition -= first;
		RaiseAndExpect("Recognition", new object[] { 1, null, SpeechLib.SpeechRecognitionType.SRTEmulated, null }, "second");
	}

	[Fact]
	public void ADO_connection_events_reach_their_handlers_and_hand_back_ref_arguments()
	{
		ADODB.ConnectionEvents_Event connection = Events<ADODB.ConnectionEvents_Event>();
		// Every parameter except the last is ref, so the handler can write values back to the
		// caller.
		ADODB.ConnectionEvents_WillConnectEventHandler first = (ref string text, ref string user, ref string password, ref int options, ref ADODB.EventStatusEnum status, ADODB.Connection c) =>
		{
			heard.Add("first " + text);
			// Setting status to adStatusCancel is what the check on args[4] detects.
			status = ADODB.EventStatusEnum.adStatusCancel;
		};
		connection.WillConnect += first;
		connection.WillConnect += (ref string text, ref string user, ref string password, ref int options, ref ADODB.EventStatusEnum status, ADODB.Connection c) => heard.Add("second");
		// The array is kept in a variable so that the test can read the ref values written back
		// into it after the raise.
		object[] args = { "DSN=x", "", "", 0, ADODB.EventStatusEnum.adStatusOK, null };
		RaiseAndExpect("WillConnect", args, "first DSN=x", "second");
		// The status the first handler wrote has been copied back into the fifth slot of the array
		// passed to Raise.
		Assert.Equal(ADODB.EventStatusEnum.adStatusCancel, args[4]);
		connection.WillConnect -= first;
		// A fresh array is used because the previous one now holds adStatusCancel.
		RaiseAndExpect("WillConnect", new object[] { "DSN=x", "", "", 0, ADODB.EventStatusEnum.adStatusOK, null }, "second");
	}

	[Fact]
	public void ADO_recordset_events_reach_their_handlers()
	{
		ADODB.RecordsetEvents_Event recordset = Events<ADODB.RecordsetEvents_Event>();
		// For arguments 3 and 10 this handler records "first 3/10". The status parameter is ref
		// but left unchanged.
		ADODB.RecordsetEvents_FetchProgressEventHandler first = (int progress, int max, ref ADODB.EventStatusEnum status, ADODB.Recordset r) => heard.Add("first " + progress + "/" + max);
		recordset.FetchProgress += first;
		recordset.FetchProgress += (int progress, int max, ref ADODB.EventStatusEnum status, ADODB.Recordset r) => heard.Add("second");
		RaiseAndExpect("FetchProgress", new object[] { 3, 10, ADODB.EventStatusEnum.adStatusOK, null }, "first 3/10", "second");
		recordset.FetchProgress -= first;
		RaiseAndExpect("FetchProgress", new object[] { 3, 10, ADODB.EventStatusEnum.adStatusOK, null }, "second");
	}

	[Fact]
	public void Script_control_events_reach_their_handlers()
	{
		MSScriptControl.DScriptControlSource_Event script = Events<MSScriptControl.DScriptControlSource_Event>();
		MSScriptControl.DScriptControlSource_TimeoutEventHandler first = () => heard.Add("first timeout");
		script.Timeout += first;
		// Error has its own handler, so the test can show that removing the Timeout handler does
		// not affect Error.
		script.Error += () => heard.Add("error");
		RaiseAndExpect("Timeout", new object[0], "first timeout");
		script.Timeout -= first;
		// After its only handler is removed, Timeout reaches no handler, so nothing is heard.
		RaiseAndExpect("Timeout", new object[0]);
		// Error still reaches its handler, because events are added and removed independently.
		RaiseAndExpect("Error", new object[0], "error");
	}

	[Fact]
	public void Phone_control_events_reach_their_handlers()
	{
		SCPHCTRLLib._ScPhCtrlEvents_Event phone = Events<SCPHCTRLLib._ScPhCtrlEvents_Event>();
		// The buffer, "555", is the third argument. The handler records it together with the code,
		// 7.
		SCPHCTRLLib._ScPhCtrlEvents_LongEventEventHandler first = (code, size, buffer) => heard.Add("first " + code + " " + buffer);
		phone.LongEvent += first;
		phone.LongEvent += (code, size, buffer) => heard.Add("second");
		RaiseAndExpect("LongEvent", new object[] { 7, 3, "555" }, "first 7 555", "second");
		phone.LongEvent -= first;
		RaiseAndExpect("LongEvent", new object[] { 7, 3, "555" }, "second");
		// Disposing the provider disconnects the handlers still added.
		((IDisposable)phone).Dispose();
		// After Dispose, not even the handler that was never removed is called.
		RaiseAndExpect("LongEvent", new object[] { 7, 3, "555" });
	}

	[Fact]
	public void Record_play_events_reach_their_handlers()
	{
		hsrecord2.__hsrecordplay_Event recorder = Events<hsrecord2.__hsrecordplay_Event>();
		// The message arrives by ref, as the delegate declares.
		hsrecord2.__hsrecordplay_ErrorDetectedEventHandler first = (ref string message) => heard.Add("first " + message);
		recorder.ErrorDetected += first;
		recorder.ErrorDetected += (ref string message) => heard.Add("second");
		// "no device" arrives as the ref message, and both handlers run in the order they were
		// added.
		RaiseAndExpect("ErrorDetected", new object[] { "no device" }, "first no device", "second");
		recorder.ErrorDetected -= first;
		RaiseAndExpect("ErrorDetected", new object[] { "no device" }, "second");
	}
}
