/*
 * Holds one builder's serialized state and lets callers write or read it through a backing chosen
 * by BuilderType: a string buffer, a stack of nested dictionaries, an XmlDocument, or an
 * XmlReader/XmlWriter over a string or a temporary file. A caller picks the backing with an
 * Initiate or SetCurrentState method. It then builds structure with paired DoContainerBegin/End
 * and DoItemBegin/End calls plus DoAddStringNode, each of which switches on the current type.
 * These calls must nest correctly, because the dictionary and XmlDocument backings track their
 * position with stacks and a current node. Results come back through GetStateAsString,
 * GetStateAsDictionary or ToStream, and Retire closes readers and writers and deletes the
 * temporary file unless told to keep it.
 */
#region Using Directives

using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using Welvoro.Comm.Context;

#endregion

namespace Welvoro.Comm.Utils
{
    #region Class States

    /// <summary>
    /// Each instance carries an id from a static counter, its current backing type and its status;
    /// ToString reports all three.
    /// </summary>
    public class StateBuilder
    {
        #region Static Members

        //---------------------------------------------------------
        //
        // Static Members
        //
        //--------------------------------------------------------- 

        private static long m_maxLength = 1024;
        /// <summary>
        /// Shared by all instances. The constructor adds one to it to give each builder its id, so
        /// the first builder created gets id 1 and the next gets id 2.
        /// </summary>
        private static long m_curVal = 0;

        #endregion

        #region Non-Static Members

        //---------------------------------------------------------
        //
        // Non-Static Members
        //
        //--------------------------------------------------------- 

        #region Private Members

        // XmlDocument members
        private XmlDocument m_doc;
        /// <summary>
        /// Insertion point for the XmlDocument backing. Item and container begins move it down to
        /// the new element, and their ends move it back to the parent.
        /// </summary>
        private XmlNode m_curNode;
        /// <summary>
        /// Opened over a string, over the temporary file, or handed in through SetStream; Retire
        /// closes it.
        /// </summary>
        private XmlReader m_reader;
        /// <summary>
        /// Writes to the temporary file, to m_stringWriter, or to a writer handed in through
        /// SetStream.
        /// </summary>
        private XmlWriter m_writer;

        // SAX members
        private FileStream m_readerFile;
        private FileStream m_writerFile;
        /// <summary>
        /// Path of the file behind the on-disk backing, empty or null when there is none. The
        /// Initiate and SetCurrentState methods delete the file it names before replacing it, and
        /// Retire deletes it unless asked not to.
        /// </summary>
        private string m_tempFilename;

        /// <summary>
        /// Top-level map for the dictionary backing. SetRootStateFromDictionary replaces it with
        /// the caller's map and puts it at the bottom of the item stack.
        /// </summary>
        private Dictionary<string, object> m_rootMap;
        private Dictionary<object, object> m_parentMap;
        private BuilderType m_builderType;
        private BuilderStatusType m_status;
        /// <summary>
        /// Buffer for the string backing, and the target of m_stringWriter when a string is written
        /// in the dictionary backing.
        /// </summary>
        private StringBuilder m_inMemoryState;
        private StringWriter m_stringWriter;
        private StringReader m_stringReader;
        /// <summary>
        /// The exact string given to SetCurrentStateFromString for in-memory reading. When it is
        /// non-empty, GetStateAsString returns it unchanged instead of the buffer.
        /// </summary>
        private string m_refState;
        /// <summary>
        /// Lists opened by DoContainerBegin in the dictionary backing, innermost on top.
        /// </summary>
        private Stack<List<object>> m_containerStack;
        /// <summary>
        /// Maps for the dictionary backing. The top map is the one DoAddStringNode writes into,
        /// DoItemBegin links under, and GetStateAsDictionary returns.
        /// </summary>
        private Stack<Dictionary<string, object>> m_itemStack;
        private List<byte[]> m_current;
        private long m_builderId;

        #endregion

        #region Public Methods

        public BuilderType CurrentType
        {
            get { return m_builderType; }
        }

        public BuilderStatusType Status
        {
            get { return m_status; }
        }

        public XmlReader Reader
        {
            get { return m_reader; }
        }

        public XmlWriter Writer
        {
            get { return m_writer; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Starts in the InMemoryString backing with empty collections. The status keeps its
        /// default, Uninitialized.
        /// </summary>
        public StateBuilder()
        {
            m_builderId = m_curVal + 1;
            m_curVal = m_builderId;
            m_builderType = BuilderType.InMemoryString;
            m_current = new List<byte[]>();
            m_rootMap = new Dictionary<string, object>();
            m_parentMap = new Dictionary<object, object>();
            m_inMemoryState = new StringBuilder();
            m_containerStack = new Stack<List<object>>();
            m_itemStack = new Stack<Dictionary<string, object>>();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Resets the storage of the current backing and marks the builder Initialized. The status
        /// is set last, so it overwrites any Writing status that InitializeSAX sets, and it is set
        /// even when InitializeSAX returns early.
        /// </summary>
        public void Initialize(ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    {
                        m_inMemoryState = new StringBuilder();
                        break;
                    }
                case BuilderType.InMemoryDictionary:
                    {
                        m_rootMap = new Dictionary<string, object>();
                        m_containerStack.Clear();
                        m_itemStack.Clear();
                        break;
                    }
                // OnDiskXmlDoc builds the same in-memory document as InMemoryXmlDoc.
                case BuilderType.InMemoryXmlDoc:
                case BuilderType.OnDiskXmlDoc:
                    {
                        InitializeXMLDOM(context);
                        break;
                    }
                case BuilderType.InMemorySAX:
                    {
                        // InitializeSAX with isInMemory true removes any temporary file and
                        // switches the type to InMemoryDictionary.
                        InitializeSAX(true, false, context);
                        break;
                    }
                case BuilderType.OnDiskSAX:
                    {
                        InitializeSAX(false, true, context);
                        break;
                    }
            }
            m_status = BuilderStatusType.Initialized;
        }

        /// <summary>
        /// With isInMemory true, any temporary file is deleted, its name is cleared, and isWrite is
        /// ignored. Otherwise, isWrite true opens an XmlWriter over the temporary file, picking a
        /// new name when there is none, and isWrite false opens an XmlReader over the existing
        /// file.
        /// </summary>
        public void InitializeSAX(bool isInMemory, bool isWrite, ICommContext context)
        {
            this.m_inMemoryState = new StringBuilder();
            if (isInMemory)
            {
                if (!string.IsNullOrEmpty(this.m_tempFilename) && File.Exists(this.m_tempFilename))
                {
                    // Renames the file with a trailing tilde and then deletes the renamed path.
                    // Every rename-then-delete pair in this class removes the temporary file this
                    // way.
                    File.Move(this.m_tempFilename, this.m_tempFilename + "~");
                    File.Delete(this.m_tempFilename + "~");
                }

                this.m_tempFilename = string.Empty;
                m_builderType = BuilderType.InMemoryDictionary;
            }
            else
            {
                 if (isWrite)
                {
                    if (string.IsNullOrEmpty(this.m_tempFilename))
                    {
                        // GetTempFileName creates an empty file under a new unique name. The next
                        // two lines remove that file so only the name is kept, and
                        // XmlWriter.Create then creates the file anew.
                        this.m_tempFilename = System.IO.Path.GetTempFileName();
                        File.Move(this.m_tempFilename, this.m_tempFilename + "~");
                        File.Delete(this.m_tempFilename + "~");
                    }

                    m_builderType = StateBuilder.BuilderType.OnDiskSAX;
                    this.m_writer = System.Xml.XmlWriter.Create(this.m_tempFilename);
                    m_status = BuilderStatusType.Writing;
                }
                else
                {
                    // Without a file to read, the method returns and leaves both the type and the
                    // status unchanged.
                    if ((string.IsNullOrEmpty(this.m_tempFilename) == true) || (File.Exists(this.m_tempFilename) == false))
                    {
                        return;
                    }

                    // Closing the writer flushes it, so the reader opened below sees everything
                    // written so far.
                    if (this.m_writer != null)
                    {
                        this.m_writer.Close();
                        this.m_writer = null;
                    }

                    FileInfo info = new FileInfo(this.m_tempFilename);
                    // A zero-length file gets no reader. Any existing reader and its string reader
                    // are closed, and the builder falls back to InMemoryString with status
                    // Uninitialized.
                    if (info.Length == 0)
                    {
                        if (this.m_reader != null)
                        {
                            this.m_reader.Close();
                            if (this.m_stringReader != null)
                            {
                                this.m_stringReader.Close();
                                this.m_stringReader = null;
                            }

                            this.m_reader = null;
                        }

                        m_status = BuilderStatusType.Uninitialized;
                        m_builderType = BuilderType.InMemoryString;
                        return;
                    }

                    m_builderType = StateBuilder.BuilderType.OnDiskSAX;
                    this.m_reader = System.Xml.XmlReader.Create(this.m_tempFilename);
                    m_status = BuilderStatusType.Reading;
                }
            }
        }

        /// <summary>
        /// Builds a document holding an XML declaration and a root element named ItemName ("Comm"),
        /// and makes that root the current node. The first DoItemBegin or DoContainerBegin
        /// therefore nests under it.
        /// </summary>
        public void InitializeXMLDOM(ICommContext context)
        {
            m_doc = new XmlDocument();
            XmlNode docNode;
            docNode = m_doc.CreateNode(XmlNodeType.XmlDeclaration, "", "");
            m_doc.AppendChild(docNode);
            XmlElement root;
            root = m_doc.CreateElement("", StateBuilder.ItemName, "");
            m_doc.AppendChild(root);
            m_curNode = root;
        }

        /// <summary>
        /// Uses the caller's dictionary object itself as the root, so later adds and item begins
        /// change that object. All stacks are cleared and the root is pushed alone, giving an item
        /// depth of 1 and a container depth of 0. The builder type is left as it is;
        /// InitiateStateAsDictionary sets it first.
        /// </summary>
        public void SetRootStateFromDictionary(Dictionary<string, object> stateDict, ICommContext context)
        {
            m_rootMap = stateDict;
            m_containerStack.Clear();
            m_parentMap.Clear();
            m_itemStack.Clear();
            m_itemStack.Push(m_rootMap);
            m_status = BuilderStatusType.Writing;
            m_refState = null;
        }

        /// <summary>
        /// Together with GetContainerStackDepth, lets a caller check that begin and end calls are
        /// balanced in the dictionary backing.
        /// </summary>
        public int GetItemStackDepth(ICommContext context)
        {
            return m_itemStack.Count;
        }

        public int GetContainerStackDepth(ICommContext context)
        {
            return m_containerStack.Count;
        }

        /// <summary>
        /// Switches to the dictionary backing and pushes the map onto the existing item stack
        /// without clearing it. The map becomes the target of later adds, and GetStateAsDictionary
        /// returns it until it is popped.
        /// </summary>
        public void SetCurrentStateFromDictionary(Dictionary<string, object> stateDict, ICommContext context)
        {
            m_builderType = BuilderType.InMemoryDictionary;
            m_itemStack.Push(stateDict);
            m_status = BuilderStatusType.Writing;
        }

        /// <summary>
        /// Loads a state string; state must not be null, since its Length is read first. In the
        /// InMemoryString or InMemorySAX backing, a string of up to m_maxLength (1024) characters
        /// is read from memory. A longer one, for example 1025 characters, switches the backing to
        /// OnDiskSAX, is written to a new random file under the given directory, and is read from
        /// there. In the dictionary backing, the string is written as text through a new XmlWriter
        /// into a fresh buffer.
        /// </summary>
        public void SetCurrentStateFromString(ref string state, string qualifiedTemporaryWritableFullPath, ICommContext context)
        {
            var length = state.Length;
            if (m_builderType == BuilderType.InMemoryString || m_builderType == BuilderType.InMemorySAX)
            {
                if (length > m_maxLength)
                {
                    m_builderType = BuilderType.OnDiskSAX;
                }
            }

            if (m_builderType == BuilderType.InMemoryString || m_builderType == BuilderType.InMemorySAX)
            {
                XmlReaderSettings settings = new XmlReaderSettings();
                m_refState = state;
                // Fragment conformance lets the reader accept text or several top-level elements
                // without a single root.
                settings.ConformanceLevel = System.Xml.ConformanceLevel.Fragment;
                m_stringReader = new StringReader(state);
                m_reader = XmlReader.Create(m_stringReader, settings);
                m_status = BuilderStatusType.Reading;
            }
            else
            {
                if (m_builderType == BuilderType.OnDiskSAX)
                {
                    // The directory is created when missing, so the file written below has a place
                    // to go.
                    DirectoryInfo di = new DirectoryInfo(qualifiedTemporaryWritableFullPath);
                    if (!di.Exists)
                    {
                        di.Create();
                    }

                    if (m_reader != null)
                    {
                        m_reader.Close();
                        m_reader = null;
                    }

                    // Remove Temp file
                    if ((string.IsNullOrEmpty(m_tempFilename) == false) && File.Exists(m_tempFilename))
                    {
                        File.Move(m_tempFilename, m_tempFilename + "~");
                        File.Delete(m_tempFilename + "~");
                    }

                    // create new temp file and write state to it
                    m_tempFilename = System.IO.Path.Combine(di.FullName, System.IO.Path.GetRandomFileName());
                    if (File.Exists(m_tempFilename))
                    {
                        File.Delete(m_tempFilename);
                    }

                    // The status is Writing only while the file is written, then it becomes
                    // Reading once the reader is open.
                    m_status = BuilderStatusType.Writing;
                    File.WriteAllText(m_tempFilename, state);

                    // create necessary writer and reader, set status
                    XmlReaderSettings settings = new XmlReaderSettings();
                    settings.ConformanceLevel = System.Xml.ConformanceLevel.Fragment;
                    m_reader = System.Xml.XmlReader.Create(m_tempFilename, settings);

                    m_status = BuilderStatusType.Reading;
                    m_inMemoryState = new StringBuilder();
                    // The buffer and the saved string are reset, because the file now holds the
                    // state.
                    m_refState = null;
                }
                else if (m_builderType == BuilderType.InMemoryDictionary)
                {
                    XmlWriterSettings settings = new XmlWriterSettings();
                    settings.ConformanceLevel = System.Xml.ConformanceLevel.Fragment;
                    m_inMemoryState = new StringBuilder();
                    m_stringWriter = new StringWriter(m_inMemoryState);
                    m_writer = XmlWriter.Create(m_stringWriter, settings);
                    m_status = BuilderStatusType.Writing;
                    // An empty state writes nothing and leaves the buffer empty.
                    if (!string.IsNullOrEmpty(state))
                    {
                        m_writer.WriteString(state);
                    }
                }
            }
        }

        /// <summary>
        /// Makes the given file the backing and opens a reader on it. The previous temporary file
        /// is deleted directly, without the rename step used elsewhere. The given file then becomes
        /// the temporary file, so a later Retire without dontDeleteTemp deletes the caller's file.
        /// </summary>
        public void SetCurrentStateFromFilePath(string filename, ICommContext context)
        {
            if (m_reader != null)
            {
                m_reader.Close();
                m_reader = null;
            }

            // Remove Temp file
            if ((string.IsNullOrEmpty(m_tempFilename) == false) && File.Exists(m_tempFilename))
            {
                File.Delete(m_tempFilename);
            }

            m_tempFilename = filename;
            m_builderType = BuilderType.OnDiskSAX;
            m_reader = System.Xml.XmlReader.Create(m_tempFilename);
            m_status = BuilderStatusType.Reading;
            m_inMemoryState = new StringBuilder();
            m_refState = null;
        }

        /// <summary>
        /// Same as Retire(false, context), so the temporary file is deleted.
        /// </summary>
        public void Retire(ICommContext context)
        {
            Retire(false, context);
        }

        /// <summary>
        /// Releases the held state: clears the buffer and the saved string, and closes the reader
        /// and writer along with any string reader or writer under them. The builder type and
        /// status stay as they were.
        /// </summary>
        public void Retire(bool dontDeleteTemp, ICommContext context)
        {
            m_refState = null;
            if (m_inMemoryState != null)
            {
                m_inMemoryState.Clear();
                m_inMemoryState = null;
            }

            if (this.m_reader != null)
            {
                this.m_reader.Close();
                if (this.m_stringReader != null)
                {
                    this.m_stringReader.Close();
                    this.m_stringReader = null;
                }

                this.m_reader = null;
            }

            if (this.m_writer != null)
            {
                this.m_writer.Close();
                if (m_stringWriter != null)
                {
                    this.m_stringWriter.Close();
                    this.m_stringWriter = null;
                }

                this.m_writer = null;
            }

            // Remove Temp file
            if (dontDeleteTemp || ((string.IsNullOrEmpty(this.m_tempFilename) == true) || (File.Exists(this.m_tempFilename) == false)))
            {
                return;
            }

            // Errors while deleting are swallowed. The finally block clears the name in every
            // outcome, so the builder stops pointing at the file even if the file still exists.
            try
            {
                File.Move(this.m_tempFilename, this.m_tempFilename + "~");
                File.Delete(this.m_tempFilename + "~");
                return;
            }
            catch (IOException)
            {
                return;
            }
            catch (System.Exception)
            {
                return;
            }
            finally
            {
                this.m_tempFilename = string.Empty;
            }
        }

        public void GetStateAsString(out string state, ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    // A string loaded by SetCurrentStateFromString takes precedence over anything
                    // appended to the buffer.
                    if (!string.IsNullOrEmpty(m_refState))
                    {
                        state = m_refState;
                        return;
                    }
                    else
                    {
                        state = m_inMemoryState.ToString();
                        break;
                    }
                // The dictionary backing has no string form and yields an empty string; its data
                // comes from GetStateAsDictionary.
                case BuilderType.InMemoryDictionary:
                    state = string.Empty;
                    break;
                case BuilderType.InMemoryXmlDoc:
                    state = m_doc.OuterXml;
                    break;
                case BuilderType.InMemorySAX:
                    if (!string.IsNullOrEmpty(m_refState))
                    {
                        state = m_refState;
                        return;
                    }
                    else
                    {
                        state = m_inMemoryState.ToString();
                        break;
                    }
                case BuilderType.OnDiskSAX:
                    {
                        // This reads the file as it is on disk. Any open writer is closed first so
                        // that its content is flushed.
                        if (m_writer != null)
                        {
                            m_writer.Close();
                            m_writer = null;
                        }

                        // m_writer is cleared as well, so further writes in this backing need a
                        // new writer from InitializeSAX or SetStream.
                        state = File.ReadAllText(m_tempFilename);
                        break;
                    }
                case BuilderType.OnDiskXmlDoc:
                    // Reads the temporary file rather than m_doc.
                    state = File.ReadAllText(m_tempFilename);
                    break;
                default:
                    state = string.Empty;
                    break;
            }
        }

        /// <summary>
        /// Opens the temporary file for reading, whatever the backing type; the caller owns the
        /// returned stream.
        /// </summary>
        public object GetStateAsStream(ICommContext context)
        {
            return System.IO.File.OpenRead(m_tempFilename);
        }

        /// <summary>
        /// With an empty stack, a new empty map is returned. Otherwise the top map itself is
        /// returned, so changes to it change the builder's state.
        /// </summary>
        public Dictionary<string, object> GetStateAsDictionary(ICommContext context)
        {
            if (m_itemStack.Count == 0)
            {
                return new Dictionary<string, object>();
            }

            return m_itemStack.Peek();
        }

        /// <summary>
        /// True only for the OnDiskSAX backing, whose state lives in a file.
        /// </summary>
        public bool IsCached(ICommContext context)
        {
            return m_builderType == BuilderType.OnDiskSAX;
        }

        /// <summary>
        /// Afterwards the status is Writing, because SetRootStateFromDictionary overwrites the
        /// Initialized status set by Initialize.
        /// </summary>
        public void InitiateStateAsDictionary(Dictionary<string, object> init, ICommContext context)
        {
            m_builderType = BuilderType.InMemoryDictionary;
            // Initialize clears the stacks and replaces the root map before the given dictionary
            // becomes the root.
            Initialize(context);
            SetRootStateFromDictionary(init, context);
        }

        /// <summary>
        /// Because InitializeSAX switches InMemorySAX to InMemoryDictionary, the builder ends in
        /// the dictionary backing with status Initialized, and any temporary file is removed.
        /// </summary>
        public void InitiateStateAsSAXInMemory(ICommContext context)
        {
            m_builderType = BuilderType.InMemorySAX;
            Initialize(context);
        }

        /// <summary>
        /// Starts a new empty string buffer; m_refState is left as it was.
        /// </summary>
        public void InitiateStateAsStringInMemory(ICommContext context)
        {
            m_builderType = BuilderType.InMemoryString;
            Initialize(context);
        }

        /// <summary>
        /// Opens filename for reading.
        /// </summary>
        public void InitiateStateAsSAX(string filename, ICommContext context)
        {
            InitiateStateAsSAX(filename, true, context);
        }

        /// <summary>
        /// isReading true opens a reader on filename, or does nothing when the file is missing.
        /// isReading false opens a writer that creates or overwrites the file. The previous
        /// temporary file is deleted first, and filename becomes the file that Retire will delete.
        /// </summary>
        public void InitiateStateAsSAX(string filename, bool isReading, ICommContext context)
        {
            // Remove Temp file
            if ((string.IsNullOrEmpty(m_tempFilename) == false) && File.Exists(m_tempFilename))
            {
                File.Move(m_tempFilename, m_tempFilename + "~");
                File.Delete(m_tempFilename + "~");
            }

            m_tempFilename = filename;
            m_builderType = BuilderType.OnDiskSAX;
            InitializeSAX(false, !isReading, context);
        }

        /// <summary>
        /// Returns the text of a FullType element in filename, or an empty string when none is
        /// found, then reopens the file for reading through InitializeSAX.
        /// </summary>
        public string InitiateStateAsSAXAndGetType(string filename, ICommContext context)
        {
            // Remove Temp file
            if ((string.IsNullOrEmpty(m_tempFilename) == false) && File.Exists(m_tempFilename))
            {
                File.Move(m_tempFilename, m_tempFilename + "~");
                File.Delete(m_tempFilename + "~");
            }

            m_tempFilename = filename;
            string type = "";
            XmlReader reader = System.Xml.XmlReader.Create(filename);
            while (reader.Read())
            {
                if ((reader.IsStartElement()) && (reader.Name == "FullType"))
                {
                    type = reader.ReadString();
                    reader.Close();
                }
            }

            reader.Close();

            m_builderType = StateBuilder.BuilderType.OnDiskSAX;
            InitializeSAX(false, false, context);
            return type;
        }

        /// <summary>
        /// Opens a container named ContainerName ("Comms") in the current backing. In the
        /// dictionary backing, a new list is stored under "Comms" in the top item map, replacing
        /// any earlier list there, and is pushed on the container stack. With no item on the stack,
        /// nothing is stored or pushed.
        /// </summary>
        public void DoContainerBegin(ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    m_inMemoryState.AppendFormat("<{0}>", StateBuilder.ContainerName);
                    break;
                case BuilderType.InMemoryDictionary:
                    if (m_itemStack.Count > 0)
                    {
                        Dictionary<string, object> curMap = m_itemStack.Peek();
                        List<object> items = new List<object>();
                        curMap[StateBuilder.ContainerName] = items;
                        m_containerStack.Push(items);
                    }
                    break;
                case BuilderType.InMemoryXmlDoc:
                    {
                        XmlElement cont = m_doc.CreateElement(StateBuilder.ContainerName);
                        m_curNode.AppendChild(cont);
                        m_curNode = cont;
                        break;
                    }
                case BuilderType.InMemorySAX:
                case BuilderType.OnDiskSAX:
                    m_writer.WriteStartElement(StateBuilder.ContainerName);
                    break;
            }
        }

        /// <summary>
        /// Closes what DoContainerBegin opened: it pops the list, moves the XmlDocument node back
        /// to its parent, or ends the element. OnDiskSAX uses WriteFullEndElement, so an empty
        /// container is always written with both a start and an end tag, while InMemorySAX may
        /// write it self-closed.
        /// </summary>
        public void DoContainerEnd(ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    m_inMemoryState.AppendFormat("</{0}>", StateBuilder.ContainerName);
                    break;
                case BuilderType.InMemoryDictionary:
                    m_containerStack.Pop();
                    break;
                case BuilderType.InMemoryXmlDoc:
                    m_curNode = m_curNode.ParentNode;
                    break;
                case BuilderType.InMemorySAX:
                    m_writer.WriteEndElement();
                    break;
                case BuilderType.OnDiskSAX:
                    m_writer.WriteFullEndElement();
                    break;
            }
        }

        /// <summary>
        /// No backing writes anything here, and the same holds for DoLocalEnd and the two children
        /// methods below.
        /// </summary>
        public void DoLocalBegin(ICommContext context)
        {
        }

        public void DoLocalEnd(ICommContext context)
        {
        }

        public void DoChildremBegin(ICommContext context)
        {
        }

        public void DoChildrenEnd(ICommContext context)
        {
        }

        /// <summary>
        /// In the dictionary backing, a new map is linked to its parent before it is pushed. An
        /// empty parent map takes it under ItemName ("Comm"); otherwise it is appended to the
        /// parent's "Comms" list. For example, after SetRootStateFromDictionary with an empty map,
        /// the first item becomes root["Comm"]. A DoContainerBegin inside that item then creates
        /// item["Comms"], and each later DoItemBegin adds to that list.
        /// </summary>
        public void DoItemBegin(ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    m_inMemoryState.AppendFormat("<{0}>", StateBuilder.ItemName);
                    break;
                case BuilderType.InMemoryDictionary:
                    Dictionary<string, object> item = new Dictionary<string, object>();
                    if (m_itemStack.Count > 0)
                    {
                        Dictionary<string, object> curMap = m_itemStack.Peek();
                        if (curMap.Count == 0)
                        {
                            curMap[StateBuilder.ItemName] = item;
                        }
                        else
                        {
                            // A parent with entries but no "Comms" key gets no link. The new map
                            // is still pushed below and receives adds.
                            if (curMap.ContainsKey(StateBuilder.ContainerName))
                            {
                                (curMap[StateBuilder.ContainerName] as List<object>).Add(item);
                            }
                        }
                    }

                    m_itemStack.Push(item);
                    break;
                case BuilderType.InMemoryXmlDoc:
                    {
                        XmlElement cont = m_doc.CreateElement(StateBuilder.ItemName);
                        m_curNode.AppendChild(cont);
                        m_curNode = cont;
                        break;
                    }
                case BuilderType.InMemorySAX:
                case BuilderType.OnDiskSAX:
                    m_writer.WriteStartElement(StateBuilder.ItemName);
                    break;
            }
        }

        /// <summary>
        /// Pairs with DoItemBegin and, like DoContainerEnd, pops the map, restores the parent node,
        /// or ends the element. OnDiskSAX again always writes a full end tag.
        /// </summary>
        public void DoItemEnd(ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    m_inMemoryState.AppendFormat("</{0}>", StateBuilder.ItemName);
                    break;
                case BuilderType.InMemoryDictionary:
                    m_itemStack.Pop();
                    break;
                case BuilderType.InMemoryXmlDoc:
                    m_curNode = m_curNode.ParentNode;
                    break;
                case BuilderType.InMemorySAX:
                    m_writer.WriteEndElement();
                    break;
                case BuilderType.OnDiskSAX:
                    m_writer.WriteFullEndElement();
                    break;
            }
        }

        /// <summary>
        /// Adds one named string value to the current item, with null treated as empty. In the
        /// string backing, the value is escaped and an empty value becomes a self-closing tag. For
        /// example, name "Id" with "a&lt;b" gives &lt;Id&gt;a&amp;lt;b&lt;/Id&gt;, and "" gives
        /// &lt;Id/&gt;; the name itself is not escaped. In the dictionary backing, the value
        /// overwrites any earlier value under the same name in the top map.
        /// </summary>
        public void DoAddStringNode(string name, string value, ICommContext context)
        {
            if (value == null)
            {
                value = string.Empty;
            }

            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    if (!string.IsNullOrEmpty(value))
                    {
                        m_inMemoryState.AppendFormat("<{0}>{1}</{0}>", name, System.Security.SecurityElement.Escape(value));
                    }
                    else
                    {
                        m_inMemoryState.AppendFormat("<{0}/>", name);
                    }

                    break;
                case BuilderType.InMemoryDictionary:
                    if (m_itemStack.Count > 0)
                    {
                        Dictionary<string, object> addMap = m_itemStack.Peek();
                        addMap[name] = value;
                    }

                    break;
                case BuilderType.InMemoryXmlDoc:
                    // The element goes under the current node, and InnerText escapes the value.
                    XmlElement properties = m_doc.CreateElement(name);
                    XmlNode propValue = m_doc.CreateNode(XmlNodeType.Text, value, "");
                    properties.InnerText = value;
                    m_curNode.AppendChild(properties);
                    break;
                case BuilderType.InMemorySAX:
                case BuilderType.OnDiskSAX:
                    m_writer.WriteElementString(name, value);
                    break;
            }
        }

        /// <summary>
        /// Takes an XmlReader or XmlWriter only in the SAX backings; any other object or backing
        /// leaves the builder unchanged. The given reader or writer replaces the current one
        /// without closing it.
        /// </summary>
        public void SetStream(object stream, ICommContext context)
        {
            switch (m_builderType)
            {
                case BuilderType.InMemorySAX:
                case BuilderType.OnDiskSAX:
                    if (stream is XmlReader)
                    {
                        m_reader = (XmlReader) stream;
                    }
                    else if (stream is XmlWriter)
                    {
                        m_writer = (XmlWriter) stream;
                    }

                    break;
            }
        }

        /// <summary>
        /// Converting current state to a input stream
        /// The input stream can be used to others to hold the current state
        /// </summary>
        /// <returns>
        /// A stream to hold current state
        /// </returns>
        public Stream ToStream(ICommContext context)
        {
            // Same as ToStream(false, context).
            return ToStream(false, context);
        }

        /// <summary>
        /// Converting current state to a input stream
        /// The input stream can be used to others to hold the current state
        /// </summary>
        public Stream ToStream(bool closeOnFinish, ICommContext context)
        {
            // The string and InMemorySAX backings return a read-only UTF-8 memory stream over the
            // buffer. OnDiskSAX closes any writer, which flushes it, and opens the temporary file
            // for reading. Every other backing, and OnDiskSAX with no file name, returns null.
            switch (m_builderType)
            {
                case BuilderType.InMemoryString:
                    return new System.IO.MemoryStream(Encoding.UTF8.GetBytes(m_inMemoryState.ToString()), false);
                case BuilderType.InMemorySAX:
                    return new System.IO.MemoryStream(Encoding.UTF8.GetBytes(m_inMemoryState.ToString()), false);
                case BuilderType.OnDiskSAX:
                    if (!string.IsNullOrEmpty(m_tempFilename))
                    {
                        if (m_writer != null)
                        {
                            m_writer.Close();
                        }

                        return System.IO.File.OpenRead(this.m_tempFilename);
                    }

                    break;
            }

            return null;
        }

        /// <summary>
        /// Picks the storage the Do methods write to. OnDiskXmlDoc builds its document in memory
        /// like InMemoryXmlDoc, but GetStateAsString reads the temporary file for it.
        /// </summary>
        public enum BuilderType
        {
            InMemoryString,
            InMemoryDictionary,
            InMemoryXmlDoc,
            InMemorySAX,
            OnDiskXmlDoc,
            OnDiskSAX
        }

        /// <summary>
        /// Initialize sets Initialized. Reading and Writing are set when a reader, writer or
        /// dictionary root is put in place.
        /// </summary>
        public enum BuilderStatusType
        {
            Uninitialized,
            Initialized,
            Reading,
            Writing,
            Idle
        }

        /// <summary>
        /// Element and key name for containers. Items use ItemName, which also names the
        /// XmlDocument root.
        /// </summary>
        public const string ContainerName = "Comms";
        public const string ItemName = "Comm";

        #region Interface Object

        /// <summary>
        /// Formats as status:type [id]. For example, the first builder created, after
        /// InitiateStateAsStringInMemory, gives Initialized:InMemoryString [1].
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0}:{1} [{2}]", m_status.ToString(), m_builderType.ToString(), m_builderId);
        }

        #endregion

        #endregion

        #endregion
    }

    #endregion
}
