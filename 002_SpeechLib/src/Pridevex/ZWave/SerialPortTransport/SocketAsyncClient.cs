/*
 * TCP client that connects to a host given as "address:port", then receives continuously in the
 * background and raises DataReceived for each chunk. Connect opens the socket and calls
 * WaitForData, which starts a BeginReceive. OnDataReceived runs on completion, raises the event,
 * then calls WaitForData again, so at most one receive is outstanding at a time. The loop ends
 * when a read returns zero bytes or the socket is closed. Send writes synchronously on the same
 * socket.
 */
using System;
using System.Net.Sockets;

namespace Pridevex.ZWave.SerialPortTransport
{   
    /// <summary>
    /// This class facilitates raising events when data has been received.
    /// </summary>
    public class SocketDataReceivedEventArgs : EventArgs
    {
        private byte[] mData;        
        /// <summary>
        /// Stores the array reference it is given; OnDataReceived passes the receive buffer itself.
        /// </summary>
        public SocketDataReceivedEventArgs(byte[] data)
        {
            Data = data;
        }
        /// <summary>
        /// The data received.
        /// </summary>
        public byte[] Data
        {
            get
            {
                return mData;
            }
            set
            {
                mData = value;
            }
        }
    }

    /// <summary>
    /// Provides a mechanism for exchanging data between different processes on the same
    /// computer or between processes on different computers connected to a network.
    /// </summary>
    public class SocketAsyncClient
    {
        /// <summary>
        /// Result of the most recent BeginReceive; overwritten on every new receive.
        /// </summary>
        private IAsyncResult m_asynResult;
        /// <summary>
        /// Completion callback, created once on the first WaitForData and reused for every later
        /// receive.
        /// </summary>
        public AsyncCallback pfnCallBack;
        /// <summary>
        /// Null before Connect and after Close; Send, Close and WaitForData all do nothing while it
        /// is null.
        /// </summary>
        public Socket m_socClient;
        private byte[] m_DataBuffer = new byte[10];
        
        /// <summary>
        /// Raised on the thread-pool thread that completes the receive, not on the caller's thread.
        /// </summary>
        public event EventHandler<SocketDataReceivedEventArgs> DataReceived;
        public SocketAsyncClient()
        { }

        /// <summary>
        /// Kept only after the format check passes, even if the connection attempt then fails.
        /// </summary>
        private string mConnectionString;
        public string ConnectionString
        {
            get { return mConnectionString; }
        }
        /// <summary>
        /// False before Connect, after Close, or when the socket reports it is no longer connected.
        /// </summary>
        public bool Connected
        {
            get { return m_socClient != null && m_socClient.Connected; }
        }
        public void Connect(string connectionString)
        {
            // The string must be non-empty and contain a colon; anything else goes to the else
            // branch and throws.
            if (!string.IsNullOrEmpty(connectionString) && connectionString.Contains(":"))
            {
                // The text before the first colon is the address and the part after it the port;
                // any further colon-separated parts are ignored.
                string[] connectionParams = connectionString.Split(':');
                mConnectionString = connectionString;

            try
            {
                // The new socket is assigned before connecting, so after a failed attempt
                // Connected reads false rather than throwing.
                m_socClient = new System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
                System.Net.IPAddress remoteIPAddress = System.Net.IPAddress.Parse(connectionParams[0]);
                // A non-numeric port throws FormatException, and a port outside 0 to 65535 makes
                // the IPEndPoint constructor throw; both are caught and thrown again below.
                int port = Convert.ToInt32(connectionParams[1]);
                System.Net.IPEndPoint remoteEndPoint = new System.Net.IPEndPoint(remoteIPAddress, port);
                // Blocks until connected or failed; reception starts only after success.
                m_socClient.Connect(remoteEndPoint);
                // Starts the receive loop, which keeps running in the background after Connect
                // returns.
                WaitForData();
            }
            catch (SocketException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            }
            else
            {
                throw new Exception(string.Format("Invalid connection string '{0}'.",connectionString));
            }
        }
        /// <summary>
        /// Starts one asynchronous receive into a new Packet, so each completion has its own buffer
        /// and socket reference.
        /// </summary>
        internal void WaitForData()
        {
            try
            {
                if (m_socClient != null)
                {
                    if (pfnCallBack == null)
                    {
                        pfnCallBack = new AsyncCallback(OnDataReceived);
                    }
                    // A fresh packet per receive keeps the delivered buffer from being overwritten
                    // by the next receive while handlers still hold it.
                    Packet packet = new Packet();
                    packet.thisSocket = m_socClient;
                    // start listening to the data asynchronously
                    m_asynResult = m_socClient.BeginReceive(packet.dataBuffer,
                        0, packet.dataBuffer.Length,
                        SocketFlags.None,
                        pfnCallBack,
                        packet);
                }
            }
            catch (SocketException se)
            {                                
                // A failure to start the receive is only logged; the loop stops and no further
                // DataReceived is raised.
                System.Diagnostics.Debugger.Log(0, "1", string.Format("\nOnDataReceived: {0}\n", se.Message));
            }
        }
        /// <summary>
        /// The data receive callback handler that is called on a reception of a packet.
        /// </summary>
        internal void OnDataReceived(IAsyncResult asyn)
        {
            try
            {
                // The state object is the Packet given to BeginReceive, so this is the same socket
                // and buffer that receive used.
                Packet theSockId = (Packet)asyn.AsyncState;
                // If the socket has disconnected, EndReceive is not called and no new receive is
                // started, so the loop ends.
                if (theSockId.thisSocket != null && theSockId.thisSocket.Connected)
                {    
                    // Returns how many bytes arrived; zero means the remote side closed the
                    // connection.
                    int iRx = theSockId.thisSocket.EndReceive(asyn);

                    // With zero bytes nothing is raised and WaitForData is not called, ending
                    // reception.
                    if (iRx > 0)
                    {
                        if (DataReceived != null)
                        {
                            // The whole buffer is raised, not only the bytes read; with the
                            // one-byte buffer and at least one byte read, that is exactly the byte
                            // received.
                            DataReceived(this, new SocketDataReceivedEventArgs(theSockId.dataBuffer));
                        }
                        // Listen the data again
                        WaitForData();
                    }
                }
            }
            catch (ObjectDisposedException)
            {
                // Close disposes the socket while a receive is pending, so the completion lands
                // here; it is logged and the loop ends.
                System.Diagnostics.Debugger.Log(0, "1", "\nOnDataReceived: Socket has been closed\n");
            }
            catch (SocketException se)
            {
                System.Diagnostics.Debugger.Log(0, "1", string.Format("\nOnDataReceived: {0}\n", se.Message));
            }
        }
        /// <summary>
        /// Closes the connection if any.
        /// </summary>
        public void Close()
        {
            // Does nothing if never connected or already closed.
            if (m_socClient != null)
            {
                m_socClient.Close();
                // Cleared so Connected, Send and WaitForData treat the client as disconnected
                // afterwards.
                m_socClient = null;
                System.Threading.Thread.Sleep(800);
            }
        }
        /// <summary>
        /// Sends the specified buffer via the socket object if any.
        /// </summary>
        public void Send(byte[] buffer)
        {
            // A send on a closed or never-opened client is silently skipped; a socket error from
            // Send is not caught here.
            if (m_socClient != null)
            {
                m_socClient.Send(buffer);
            }
        }
    }
    /// <summary>
    /// Per-receive state passed through BeginReceive to OnDataReceived.
    /// </summary>
    public class Packet
    {
        public Socket thisSocket;
        /// <summary>
        /// One byte long, so each receive completes with at most one byte and DataReceived fires
        /// once per byte.
        /// </summary>
        public byte[] dataBuffer = new byte[1];
    }
}
