// Stands in for Xceed.Ftp, the FTP client component FTPSiteManager2 uses (MultiXceedFtp, FormMain,
// FtpConfig, Globals). Only the members those callers use, written from the calls; the FTP work is
// done by the NuGet package FluentFTP.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text.RegularExpressions;
using FluentFTP.Helpers;
using F = FluentFTP;

namespace Xceed.Ftp
{
    // Numbered so the program's stored default (1) is Binary.
    public enum RepresentationType { Ascii = 0, Binary = 1 }
    public enum TransferState { NotTransferring, Sending, Receiving }
    public enum FtpItemType { File, Folder, Link, Other }

    public static class Licenser
    {
        public static string LicenseKey { get; set; }
    }

    public class HttpProxyClient
    {
        internal readonly string Host, UserName, Password;
        internal readonly int Port;

        public HttpProxyClient(string address, int port, string userName, string password)
        {
            Host = address; Port = port; UserName = userName; Password = password;
        }
    }

    public class FtpReply
    {
        internal FtpReply(int code) { ReplyCode = code; }
        public int ReplyCode { get; }
    }

    public class ReplyReceivedEventArgs : EventArgs
    {
        internal ReplyReceivedEventArgs(FtpReply reply) { Reply = reply; }
        public FtpReply Reply { get; }
    }

    public class FileTransferStatusEventArgs : EventArgs
    {
        internal FileTransferStatusEventArgs(string remote, long done, long total, long speed)
        {
            RemoteFilename = remote; BytesTransferred = done; BytesTotal = total; BytesPerSecond = speed;
        }
        public string RemoteFilename { get; }
        public long BytesTransferred { get; }
        /// <summary>0 when the size is unknown.</summary>
        public long BytesTotal { get; }
        public int BytesPercent => BytesTotal > 0 ? (int)(BytesTransferred * 100 / BytesTotal) : 0;
        public long BytesPerSecond { get; }
    }

    public class FtpItemInfo
    {
        internal FtpItemInfo(string name, FtpItemType type, long size, DateTime date)
        {
            Name = name; Type = type; Size = size; DateTime = date;
        }
        public string Name { get; }
        public FtpItemType Type { get; }
        public long Size { get; }
        public DateTime DateTime { get; }
        public bool IsEmpty => string.IsNullOrEmpty(Name);
    }

    public class FtpItemInfoList : List<FtpItemInfo> { }

    public class FtpException : Exception
    {
        public FtpException(string message, Exception inner = null) : base(message, inner) { }
    }

    /// <summary>Thrown by a transfer that Abort interrupted.</summary>
    public class FtpAbortException : FtpException
    {
        public FtpAbortException(string message) : base(message) { }
    }

    /// <summary>The InnerException of the FtpException of an operation that timed out.</summary>
    public class FtpTimeoutException : FtpException
    {
        public FtpTimeoutException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>
    /// Blocking FTP client. FluentFTP connects and logs in in one step, so Connect only reaches the
    /// server (or the proxy) and Login opens the session.
    /// </summary>
    public class FtpClient
    {
        static readonly Regex ReplyLine = new Regex(@"^(?:Response|Stale):\s+(\d{3}) ");
        // FluentFTP keeps the control socket to itself.
        static readonly PropertyInfo SocketOf = typeof(F.FtpSocketStream).GetProperty("Socket", BindingFlags.NonPublic | BindingFlags.Instance);

        F.FtpClient link;
        string host;
        int port;
        bool loggedIn;
        volatile bool busy, abort, closing;
        volatile TransferState state;

        public event EventHandler<FileTransferStatusEventArgs> FileTransferStatus;
        public event EventHandler<ReplyReceivedEventArgs> ReplyReceived;
        public event EventHandler Disconnected;

        /// <summary>Receives the commands sent and the replies received.</summary>
        public TextWriter TraceWriter { get; set; }
        /// <summary>Seconds.</summary>
        public int Timeout { get; set; } = 60;
        /// <summary>Seconds between NOOPs on an idle link; 0 sends none. Applies from the next Login.</summary>
        public int KeepAliveInterval { get; set; }
        public RepresentationType RepresentationType { get; set; } = RepresentationType.Binary;
        public bool PassiveTransfer { get; set; } = true;
        /// <summary>Applies from the next Connect and Login.</summary>
        public HttpProxyClient Proxy { get; set; }
        /// <summary>Nothing before the first Connect.</summary>
        public IPEndPoint ServerAddress { get; private set; }
        public bool Busy => busy;
        public TransferState TransferState => state;
        public bool Connected => link != null && link.IsConnected;

        F.FtpClient Link => link ?? throw new InvalidOperationException("The client is not logged in.");

        public void Connect(string hostName, int port)
        {
            Run(() =>
            {
                using (var tcp = new TcpClient())
                {
                    var wait = tcp.BeginConnect(Proxy?.Host ?? hostName, Proxy?.Port ?? port, null, null);
                    if (!wait.AsyncWaitHandle.WaitOne(Timeout * 1000))
                        throw new TimeoutException("Timed out connecting to " + hostName + ".");
                    tcp.EndConnect(wait);
                    ServerAddress = (IPEndPoint)tcp.Client.RemoteEndPoint;
                }
                host = hostName;
                this.port = port;
                return 0;
            });
        }

        public void Login() => Login("anonymous", "anonymous@");

        public void Login(string userName, string password)
        {
            if (host == null) throw new FtpException("Connect must come before Login.");
            Drop();
            Run(() =>
            {
                var user = new NetworkCredential(userName, password);
                link = Proxy == null ? new F.FtpClient(host, user, port)
                    : new F.Proxy.SyncProxy.FtpClientHttp11Proxy(new F.FtpProxyProfile
                    {
                        ProxyHost = Proxy.Host, ProxyPort = Proxy.Port,
                        ProxyCredentials = new NetworkCredential(Proxy.UserName, Proxy.Password),
                        FtpHost = host, FtpPort = port, FtpCredentials = user,
                    });
                link.LegacyLogger = Log;
                link.Config.Noop = KeepAliveInterval > 0;
                link.Config.NoopInterval = KeepAliveInterval * 1000;
                Configure();
                link.Connect();
                loggedIn = true;
                return 0;
            });
        }

        public void Disconnect()
        {
            if (link == null) return;
            try { if (link.IsConnected && !Closed(link)) link.Disconnect(); }
            finally { Drop(); }
        }

        /// <summary>Interrupts a running SendFile or ReceiveFile, which then throws FtpAbortException.</summary>
        public void Abort() => abort = true;

        public void ChangeCurrentFolder(string folder) => Run(() => { Link.SetWorkingDirectory(folder); return 0; });

        // By name, as FluentFTP refuses "..".
        public void ChangeToParentFolder() => Run(() => { Link.SetWorkingDirectory(Link.GetWorkingDirectory().GetFtpDirectoryName()); return 0; });

        public FtpItemInfoList GetFolderContents(string folderMask) => Run(() =>
        {
            var list = new FtpItemInfoList();
            foreach (var item in Link.GetListing(folderMask ?? ""))
            {
                var type = item.Type == F.FtpObjectType.File ? FtpItemType.File
                    : item.Type == F.FtpObjectType.Directory ? FtpItemType.Folder
                    : item.Type == F.FtpObjectType.Link ? FtpItemType.Link : FtpItemType.Other;
                list.Add(new FtpItemInfo(item.Name, type, item.Size, item.Modified));
            }
            return list;
        });

        public void CreateFolder(string folder) => Command("MKD", folder);

        public void DeleteFolder(string folder) => Command("RMD", folder);

        public void DeleteFile(string file) => Run(() => { Link.DeleteFile(file); return 0; });

        public void RenameFile(string oldName, string newName) => Run(() => { Link.Rename(oldName, newName); return 0; });

        public void SendFile(string localFile, string remoteFile, bool append) =>
            Transfer(TransferState.Sending, remoteFile, new FileInfo(localFile).Length, progress =>
                Link.UploadFile(localFile, remoteFile,
                    append ? F.FtpRemoteExists.AddToEndNoCheck : F.FtpRemoteExists.NoCheck,
                    false, F.FtpVerify.None, progress));

        // Given a progress callback, FluentFTP stops a download at the size the server reports, which
        // cuts a text (ASCII) file whose line ends grow on the way: those go without one.
        public void ReceiveFile(string remoteFile, string localFile) =>
            Transfer(TransferState.Receiving, remoteFile, -1, progress =>
                Link.DownloadFile(localFile, remoteFile, F.FtpLocalExists.Overwrite, F.FtpVerify.None,
                    RepresentationType == RepresentationType.Ascii ? null : progress));

        void Command(string verb, string path) => Run(() =>
        {
            var reply = Link.Execute(verb + " " + path.Replace('\\', '/'));
            if (!reply.Success) throw new F.Exceptions.FtpCommandException(reply);
            return 0;
        });

        void Transfer(TransferState kind, string remote, long total, Func<Action<F.FtpProgress>, F.FtpStatus> run) => Run(() =>
        {
            abort = false;
            state = kind;
            try
            {
                if (total < 0) total = Math.Max(0, Link.GetFileSize(remote));
                var last = DateTime.MinValue;
                var status = run(p =>
                {
                    // Thrown out of FluentFTP's transfer loop, which then closes the data connection.
                    if (abort) throw new OperationCanceledException();
                    // FluentFTP reports every block; the event comes at most ten times a second (and
                    // at the end), so a fast link does not flood the window that shows it.
                    if (p.TransferredBytes < total && (DateTime.UtcNow - last).TotalMilliseconds < 100) return;
                    last = DateTime.UtcNow;
                    FileTransferStatus?.Invoke(this, new FileTransferStatusEventArgs(remote, p.TransferredBytes, total, (long)p.TransferSpeed));
                });
                if (status == F.FtpStatus.Failed) throw new IOException("The transfer of " + remote + " failed.");
                return 0;
            }
            // A 1xx reply started the transfer. FluentFTP drops the data connection without reading
            // the server's last reply to it, which is read here, or the next command would take it
            // for its own.
            catch when (abort && link?.LastReply.Code?.StartsWith("1") == true)
            {
                try { Link.GetReply(); } catch (Exception) { }
                throw;
            }
            finally { state = TransferState.NotTransferring; }
        });

        void Configure()
        {
            var config = link.Config;
            config.ConnectTimeout = config.ReadTimeout = config.DataConnectionConnectTimeout = config.DataConnectionReadTimeout = Timeout * 1000;
            config.DataConnectionType = PassiveTransfer ? F.FtpDataConnectionType.AutoPassive : F.FtpDataConnectionType.AutoActive;
            config.UploadDataType = config.DownloadDataType = RepresentationType == RepresentationType.Ascii ? F.FtpDataType.ASCII : F.FtpDataType.Binary;
            config.TimeConversion = F.FtpDate.LocalTime;
        }

        /// <summary>
        /// Runs one operation as Busy and turns its failure into FtpException (FtpAbortException after
        /// Abort, a FtpTimeoutException inside on a timeout); a link found dead, or closed by the
        /// server with a 421 reply, raises Disconnected.
        /// </summary>
        T Run<T>(Func<T> operation)
        {
            busy = true;
            try
            {
                if (link != null) Configure();
                if (loggedIn && Closed(link))
                {
                    Drop();
                    throw new FtpException("The server closed the connection.");
                }
                return operation();
            }
            catch (Exception e) when (!(e is FtpException))
            {
                if (Find(e, x => x is OperationCanceledException) && abort) throw new FtpAbortException("The transfer was aborted.");
                if (loggedIn && !link.IsConnected) Drop();
                if (Find(e, x => x is TimeoutException || (x as SocketException)?.SocketErrorCode == SocketError.TimedOut))
                    throw new FtpException(e.Message, new FtpTimeoutException(e.Message, e));
                // FluentFTP wraps the server's refusal of a transfer in a general error: the refusal is the reason.
                if (e.InnerException is F.Exceptions.FtpCommandException) e = e.InnerException;
                throw new FtpException(e.Message, e);
            }
            finally
            {
                busy = false;
                if (closing) { closing = false; Drop(); }
            }
        }

        // The server has closed the link and left no reply unread: FluentFTP would send the next
        // command (QUIT too) and wait out the time-out for a reply that cannot come.
        static bool Closed(F.FtpClient link)
        {
            var socket = link.IsConnected ? (Socket)SocketOf.GetValue(((F.IInternalFtpClient)link).GetBaseStream()) : null;
            return socket != null && socket.Poll(0, SelectMode.SelectRead) && socket.Available == 0;
        }

        static bool Find(Exception e, Func<Exception, bool> test)
        {
            for (; e != null; e = e.InnerException) if (test(e)) return true;
            return false;
        }

        void Drop()
        {
            var old = link;
            link = null;
            if (old != null && Closed(old)) old.Config.DisconnectWithQuit = false;
            old?.Dispose();
            if (loggedIn)
            {
                loggedIn = false;
                Disconnected?.Invoke(this, EventArgs.Empty);
            }
        }

        // FluentFTP's log: commands and replies go to TraceWriter, each reply (also a stale one read
        // before a command) raises ReplyReceived.
        void Log(F.FtpTraceLevel level, string message)
        {
            if (!(message.StartsWith("Command:") || message.StartsWith("Response:") || message.StartsWith("Stale:"))) return;
            var writer = TraceWriter;
            if (writer != null) lock (writer) { writer.WriteLine(message); writer.Flush(); }
            foreach (var line in message.Split('\n'))
            {
                var match = ReplyLine.Match(line);
                if (!match.Success) continue;
                // A 421 read as the answer to a command closes the link; a stale one was read
                // before a command, and FluentFTP has already reconnected.
                if (match.Groups[1].Value == "421" && line.StartsWith("Response:")) closing = true;
                ReplyReceived?.Invoke(this, new ReplyReceivedEventArgs(new FtpReply(int.Parse(match.Groups[1].Value))));
            }
        }
    }

    public class AsyncFtpClient : FtpClient { }
}
