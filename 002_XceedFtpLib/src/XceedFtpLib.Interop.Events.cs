/*
 * Declares the FTP component's COM event interface, one parameterless delegate type per event, the
 * add_/remove_ interface that managed code subscribes through, and the sink class that the
 * component calls. The component calls a method on DXceedFtpEvents_SinkHelper, and the sink
 * forwards that call to its delegate field for the same event. When that field is null, the call
 * does nothing. The cookie field and the delegate fields are public, so the code that creates,
 * advises and unadvises each sink sets and reads them from outside.
 */
using System.Runtime.InteropServices;

namespace XceedFtpLib
{
    public interface IXceedFtpEvents
    {
    }

    // The component's event (source) interface, requested by IID from its connection point container.
    [Guid("FF8DA183-3574-11D4-8068-0060082AE372"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface DXceedFtpEvents
    {
        /// <summary>
        /// None of the fifteen events carries arguments here, so a handler learns only that the
        /// event happened. The interface is IDispatch-based, so the component reaches these members
        /// through late-bound calls rather than a vtable.
        /// </summary>
        void Disconnected();
        void FileMatched();
        void FileTransferStatus();
        void ListingFolderItem();
        void LoggingCommandLine();
        void ParsingListLine();
        void ProcessCompleted();
        void ReceivingFile();
        void ReceivingMemoryFileData();
        void ReplacingFile();
        void ScanningFolder();
        void SendingFile();
        void SkippingFile();
        void AccountRequired();
        void PasswordRequired();
    }

    /// <summary>
    /// Each delegate matches its interface method's empty signature. The types are still distinct
    /// from one another, although one method group, such as the tests' First, converts to any of
    /// them.
    /// </summary>
    public delegate void DXceedFtpEvents_DisconnectedEventHandler();
    public delegate void DXceedFtpEvents_FileMatchedEventHandler();
    public delegate void DXceedFtpEvents_FileTransferStatusEventHandler();
    public delegate void DXceedFtpEvents_ListingFolderItemEventHandler();
    public delegate void DXceedFtpEvents_LoggingCommandLineEventHandler();
    public delegate void DXceedFtpEvents_ParsingListLineEventHandler();
    public delegate void DXceedFtpEvents_ProcessCompletedEventHandler();
    public delegate void DXceedFtpEvents_ReceivingFileEventHandler();
    public delegate void DXceedFtpEvents_ReceivingMemoryFileDataEventHandler();
    public delegate void DXceedFtpEvents_ReplacingFileEventHandler();
    public delegate void DXceedFtpEvents_ScanningFolderEventHandler();
    public delegate void DXceedFtpEvents_SendingFileEventHandler();
    public delegate void DXceedFtpEvents_SkippingFileEventHandler();
    public delegate void DXceedFtpEvents_AccountRequiredEventHandler();
    public delegate void DXceedFtpEvents_PasswordRequiredEventHandler();

    /// <summary>
    /// The add_X and remove_X names are the ones C# gives to event accessors, and callers here call
    /// them directly as methods. The tests show that removing a handler that was never added is
    /// ignored, and that a handler added twice must be removed twice.
    /// </summary>
    public interface DXceedFtpEvents_Event
    {
        void add_Disconnected(DXceedFtpEvents_DisconnectedEventHandler handler);
        void remove_Disconnected(DXceedFtpEvents_DisconnectedEventHandler handler);
        void add_FileMatched(DXceedFtpEvents_FileMatchedEventHandler handler);
        void remove_FileMatched(DXceedFtpEvents_FileMatchedEventHandler handler);
        void add_FileTransferStatus(DXceedFtpEvents_FileTransferStatusEventHandler handler);
        void remove_FileTransferStatus(DXceedFtpEvents_FileTransferStatusEventHandler handler);
        void add_ListingFolderItem(DXceedFtpEvents_ListingFolderItemEventHandler handler);
        void remove_ListingFolderItem(DXceedFtpEvents_ListingFolderItemEventHandler handler);
        void add_LoggingCommandLine(DXceedFtpEvents_LoggingCommandLineEventHandler handler);
        void remove_LoggingCommandLine(DXceedFtpEvents_LoggingCommandLineEventHandler handler);
        void add_ParsingListLine(DXceedFtpEvents_ParsingListLineEventHandler handler);
        void remove_ParsingListLine(DXceedFtpEvents_ParsingListLineEventHandler handler);
        void add_ProcessCompleted(DXceedFtpEvents_ProcessCompletedEventHandler handler);
        void remove_ProcessCompleted(DXceedFtpEvents_ProcessCompletedEventHandler handler);
        void add_ReceivingFile(DXceedFtpEvents_ReceivingFileEventHandler handler);
        void remove_ReceivingFile(DXceedFtpEvents_ReceivingFileEventHandler handler);
        void add_ReceivingMemoryFileData(DXceedFtpEvents_ReceivingMemoryFileDataEventHandler handler);
        void remove_ReceivingMemoryFileData(DXceedFtpEvents_ReceivingMemoryFileDataEventHandler handler);
        void add_ReplacingFile(DXceedFtpEvents_ReplacingFileEventHandler handler);
        void remove_ReplacingFile(DXceedFtpEvents_ReplacingFileEventHandler handler);
        void add_ScanningFolder(DXceedFtpEvents_ScanningFolderEventHandler handler);
        void remove_ScanningFolder(DXceedFtpEvents_ScanningFolderEventHandler handler);
        void add_SendingFile(DXceedFtpEvents_SendingFileEventHandler handler);
        void remove_SendingFile(DXceedFtpEvents_SendingFileEventHandler handler);
        void add_SkippingFile(DXceedFtpEvents_SkippingFileEventHandler handler);
        void remove_SkippingFile(DXceedFtpEvents_SkippingFileEventHandler handler);
        void add_AccountRequired(DXceedFtpEvents_AccountRequiredEventHandler handler);
        void remove_AccountRequired(DXceedFtpEvents_AccountRequiredEventHandler handler);
        void add_PasswordRequired(DXceedFtpEvents_PasswordRequiredEventHandler handler);
        void remove_PasswordRequired(DXceedFtpEvents_PasswordRequiredEventHandler handler);
    }

    // Advised on the connection point once per subscription; calls its one set delegate.
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DXceedFtpEvents_SinkHelper : DXceedFtpEvents
    {
        /// <summary>
        /// Never read inside this class; the code that advises and unadvises the sink stores it and
        /// reads it back.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// All fifteen delegate fields default to null. Whichever field is set decides which
        /// incoming event reaches a handler, and any other event that calls this sink meets a null
        /// field and is dropped, as the FileMatched test shows.
        /// </summary>
        public DXceedFtpEvents_DisconnectedEventHandler m_DisconnectedDelegate;
        public DXceedFtpEvents_FileMatchedEventHandler m_FileMatchedDelegate;
        public DXceedFtpEvents_FileTransferStatusEventHandler m_FileTransferStatusDelegate;
        public DXceedFtpEvents_ListingFolderItemEventHandler m_ListingFolderItemDelegate;
        public DXceedFtpEvents_LoggingCommandLineEventHandler m_LoggingCommandLineDelegate;
        public DXceedFtpEvents_ParsingListLineEventHandler m_ParsingListLineDelegate;
        public DXceedFtpEvents_ProcessCompletedEventHandler m_ProcessCompletedDelegate;
        public DXceedFtpEvents_ReceivingFileEventHandler m_ReceivingFileDelegate;
        public DXceedFtpEvents_ReceivingMemoryFileDataEventHandler m_ReceivingMemoryFileDataDelegate;
        public DXceedFtpEvents_ReplacingFileEventHandler m_ReplacingFileDelegate;
        public DXceedFtpEvents_ScanningFolderEventHandler m_ScanningFolderDelegate;
        public DXceedFtpEvents_SendingFileEventHandler m_SendingFileDelegate;
        public DXceedFtpEvents_SkippingFileEventHandler m_SkippingFileDelegate;
        public DXceedFtpEvents_AccountRequiredEventHandler m_AccountRequiredDelegate;
        public DXceedFtpEvents_PasswordRequiredEventHandler m_PasswordRequiredDelegate;

        /// <summary>
        /// The null-conditional Invoke reads the field once, so clearing the field between the
        /// check and the call cannot raise a NullReferenceException. An exception thrown by the
        /// handler is not caught here and goes back to whatever raised the event. If the field
        /// holds a multicast delegate, each handler in it runs in order.
        /// </summary>
        public void Disconnected() { m_DisconnectedDelegate?.Invoke(); }
        public void FileMatched() { m_FileMatchedDelegate?.Invoke(); }
        public void FileTransferStatus() { m_FileTransferStatusDelegate?.Invoke(); }
        public void ListingFolderItem() { m_ListingFolderItemDelegate?.Invoke(); }
        public void LoggingCommandLine() { m_LoggingCommandLineDelegate?.Invoke(); }
        public void ParsingListLine() { m_ParsingListLineDelegate?.Invoke(); }
        public void ProcessCompleted() { m_ProcessCompletedDelegate?.Invoke(); }
        public void ReceivingFile() { m_ReceivingFileDelegate?.Invoke(); }
        public void ReceivingMemoryFileData() { m_ReceivingMemoryFileDataDelegate?.Invoke(); }
        public void ReplacingFile() { m_ReplacingFileDelegate?.Invoke(); }
        public void ScanningFolder() { m_ScanningFolderDelegate?.Invoke(); }
        public void SendingFile() { m_SendingFileDelegate?.Invoke(); }
        public void SkippingFile() { m_SkippingFileDelegate?.Invoke(); }
        public void AccountRequired() { m_AccountRequiredDelegate?.Invoke(); }
        public void PasswordRequired() { m_PasswordRequiredDelegate?.Invoke(); }
    }
}
