/*
 * Keeps a whole store, or one sub tree, in a single XML file and answers the IStoreProvider calls
 * from a CacheProvider filled by Load. Load runs on the first OpenConnection or on any call
 * through EnsureLoaded. Every change goes into the cache and then calls Modified, which writes the
 * file at once when no connection is open and otherwise leaves the write to the last
 * CloseConnection. WriteObject and ReadObject turn items into elements and back by reflection over
 * public fields and nested Params classes. Passwords of shared credentials live only in
 * m_SharedPasswords, and reads hand out copies with passwords, inherited tab colour and parent
 * sorting filled in.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Xml;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;
using prileno.vSIT2;

namespace prileno.vRDCommonLib.Providers
{
    /// <summary>
    /// The store kept in one XML file: the module's store in file mode, and the files written by
    /// export and read by import. The items are held in a CacheProvider while the file is open;
    /// the last CloseConnection writes them back when something changed. The file mode store has
    /// one user, so it knows no other users' private credentials.
    /// </summary>
    public class XMLStoreProvider : IStoreProvider
    {
        #region Member
        /// <summary>
        /// Version written to every file; a file of another version is refused.
        /// </summary>
        public const string StoreVersion = "7.6";
        /// <summary>
        /// Load refuses a file whose document element has another name, returning Fail_FileFormat.
        /// </summary>
        private const string RootElement = "vRDStore";

        private string m_FileName;
        private bool m_Encrypted;
        private bool m_WholeStore;
        /// <summary>
        /// Holds every item of the file while it is loaded; reads copy out of it and changes write
        /// into it.
        /// </summary>
        private CacheProvider cp = new CacheProvider();
        private List<HistoryParams> m_History = new List<HistoryParams>();
        /// <summary>
        /// Kept apart from the cache's connections and written as its own DefaultConnection
        /// element.
        /// </summary>
        private ConnectionParams m_DefaultConnection;
        /// <summary>
        /// The passwords of the shared credentials, encrypted as in the file; the items hold
        /// none.
        /// </summary>
        private Dictionary<int, string> m_SharedPasswords = new Dictionary<int, string>();
        /// <summary>
        /// One counter serves the ids of new items and the order numbers of new and moved items. It
        /// is saved as the NextId attribute and read back by Load.
        /// </summary>
        private int m_NextId = 1;
        /// <summary>
        /// Set after a successful read or when no file exists yet. A failed Load leaves it false,
        /// so the next call reads the file again.
        /// </summary>
        private bool m_Loaded;
        /// <summary>
        /// Set by Modified and cleared by a successful Save or Load, and CloseConnection writes
        /// only while it is set.
        /// </summary>
        private bool m_Modified;
        /// <summary>
        /// Number of open connections. While it is above 0, Modified leaves the write to the last
        /// CloseConnection.
        /// </summary>
        private int m_ConnCount;
        /// <summary>
        /// While true, GetSubCredentials returns every credentials set, whatever its parent.
        /// </summary>
        private bool m_GetAllCredentialsForPwdChange;
        private bool m_IgnoreErrorOnRootFolders;
        #endregion

        #region ctor
        /// <summary>
        /// The file mode store of the current user.
        /// </summary>
        public XMLStoreProvider()
            : this(Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "vRDStore.xml"), false, true)
        {
        }

        /// <summary>
        /// A store file.
        /// </summary>
        /// <param name="file">path of the file</param>
        /// <param name="encrypted">the file is protected with a password the user is asked for</param>
        /// <param name="wholeStore">the file holds the whole store with its three root folders;
        /// otherwise it holds one sub tree, and every root id stands for the one root</param>
        public XMLStoreProvider(string file, bool encrypted, bool wholeStore)
        {
            // Nothing is read here; the first OpenConnection or EnsureLoaded reads the file.
            m_FileName = file;
            m_Encrypted = encrypted;
            m_WholeStore = wholeStore;
        }
        #endregion

        #region Properties
        public CacheProvider CacheProvider
        {
            get { return cp; }
        }

        public bool GetAllCredentialsForPwdChange
        {
            set { m_GetAllCredentialsForPwdChange = value; }
        }

        /// <summary>
        /// While set, a missing root folder is not reported.
        /// </summary>
        public bool IgnoreErrorOnRootFolders
        {
            get { return m_IgnoreErrorOnRootFolders; }
            set { m_IgnoreErrorOnRootFolders = value; }
        }
        #endregion

        #region connection / file
        /// <summary>
        /// Reference-counted like the database store; the first open reads the file.
        /// </summary>
        public SPResult OpenConnection()
        {
            // Example: two opens read the file once and leave the count at 2. A failing Load
            // returns its result and the count stays as it was.
            if (!m_Loaded)
            {
                SPResult result = Load();
                if (result != SPResult.No_Error)
                    return result;
            }
            m_ConnCount++;
            return SPResult.No_Error;
        }

        /// <summary>
        /// The last close writes the file if anything changed.
        /// </summary>
        public SPResult CloseConnection()
        {
            // Example: a count of 2 drops to 1 with no write, and a count of 1 drops to 0 and
            // writes if modified. A close with no open connection also resets the count to 0 and
            // may write.
            if (m_ConnCount > 1)
            {
                m_ConnCount--;
                return SPResult.No_Error;
            }
            m_ConnCount = 0;
            return m_Modified ? Save() : SPResult.No_Error;
        }

        private void EnsureLoaded()
        {
            // The result of Load is not looked at here. After a failure m_Loaded stays false, so
            // the next call tries again.
            if (!m_Loaded)
                Load();
        }

        /// <summary>
        /// Changes made outside an open connection are written at once.
        /// </summary>
        private void Modified()
        {
            m_Modified = true;
            // The result of Save is not returned to the caller. After a failed write m_Modified
            // stays set, so a later CloseConnection writes again.
            if (m_ConnCount == 0)
                Save();
        }

        private SPResult Load()
        {
            // A missing file counts as an empty store, and the first Save creates it.
            if (!File.Exists(m_FileName))
            {
                m_Loaded = true;
                return SPResult.No_Error;
            }
            XmlDocument doc = new XmlDocument();
            // No external resources, such as a DTD, are fetched while the document is parsed.
            doc.XmlResolver = null;
            if (m_Encrypted)
            {
                // CryptoHelper fills doc from the protected file. Any result other than Ok is
                // returned unchanged, and nothing is cleared.
                SPResult result = CryptoHelper.DecryptWithPassword(m_FileName, doc);
                if (result != SPResult.Ok)
                    return result;
            }
            else
            {
                try
                {
                    doc.Load(m_FileName);
                }
                catch (XmlException)
                {
                    return SPResult.Fail_FileFormat;
                }
            }
            // An empty or foreign document gives Fail_FileFormat, and any version string other
            // than StoreVersion gives Fail_WrongVersion. Both checks come before the cache is
            // cleared, so a refused file leaves the current items in place.
            XmlElement root = doc.DocumentElement;
            if (root == null || root.Name != RootElement)
                return SPResult.Fail_FileFormat;
            if (root.GetAttribute("Version") != StoreVersion)
                return SPResult.Fail_WrongVersion;

            cp.ClearCache();
            m_History.Clear();
            m_DefaultConnection = null;
            m_SharedPasswords.Clear();
            // XmlConvert.ToInt32 reads the attribute as invariant digits; with "42" the next new
            // item gets id 42.
            m_NextId = XmlConvert.ToInt32(root.GetAttribute("NextId"));
            List<IconParams> icons = new List<IconParams>();
            // Elements with other names are skipped. Set*InCache replaces by id, so of two
            // elements with the same id the later one stays.
            foreach (XmlElement e in root.ChildNodes)
            {
                switch (e.Name)
                {
                    case "Folder":
                        cp.SetFolderInCache((FolderParams)ReadObject(e, new FolderParams()));
                        break;
                    case "Connection":
                        cp.SetConnectionInCache((ConnectionParams)ReadObject(e, new ConnectionParams()));
                        break;
                    case "DefaultConnection":
                        m_DefaultConnection = (ConnectionParams)ReadObject(e, new ConnectionParams());
                        break;
                    case "Credential":
                        cp.SetCredentialsInCache(ReadCredentials(e));
                        break;
                    case "ExternalApp":
                        cp.SetExternalAppInCache((ExternalAppParams)ReadObject(e, new ExternalAppParams()));
                        break;
                    case "Icon":
                        icons.Add((IconParams)ReadObject(e, new IconParams()));
                        break;
                    case "History":
                        m_History.Add((HistoryParams)ReadObject(e, new HistoryParams()));
                        break;
                }
            }
            // Set even when the file has no icons, so after a load CachedIcons is an empty list
            // rather than null.
            cp.CachedIcons = icons;
            m_Loaded = true;
            m_Modified = false;
            return SPResult.No_Error;
        }

        /// <summary>
        /// One write at a time: the connection dialog's save worker and the UI thread may both close
        /// the store after a change.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        private SPResult Save()
        {
            // The document is built from scratch each time, in the order folders, connections,
            // default connection, credentials, applications, icons, history. Load accepts the
            // elements in any order.
            XmlDocument doc = new XmlDocument();
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", null));
            XmlElement root = doc.CreateElement(RootElement);
            root.SetAttribute("Version", StoreVersion);
            root.SetAttribute("NextId", XmlConvert.ToString(m_NextId));
            doc.AppendChild(root);
            foreach (FolderParams f in cp.CachedFolders)
                root.AppendChild(WriteObject(doc, "Folder", f));
            foreach (ConnectionParams c in cp.CachedConnections)
                root.AppendChild(WriteObject(doc, "Connection", c));
            if (m_DefaultConnection != null)
                root.AppendChild(WriteObject(doc, "DefaultConnection", m_DefaultConnection));
            foreach (CredentialsParams c in cp.CachedCredentials)
                root.AppendChild(WriteCredentials(doc, c));
            foreach (ExternalAppParams a in cp.CachedExternalApps)
                root.AppendChild(WriteObject(doc, "ExternalApp", a));
            // Icons that were never read or set are null and write nothing.
            if (cp.CachedIcons != null)
                foreach (IconParams i in cp.CachedIcons)
                    root.AppendChild(WriteObject(doc, "Icon", i));
            foreach (HistoryParams h in m_History)
                root.AppendChild(WriteObject(doc, "History", h));

            SPResult result = SPResult.No_Error;
            if (m_Encrypted)
                result = CryptoHelper.EncryptWithPassword(doc, m_FileName);
            else
            {
                // A bare file name has no directory part, so no directory is created for it.
                string dir = Path.GetDirectoryName(m_FileName);
                if (!string.IsNullOrEmpty(dir))
                    Directory.CreateDirectory(dir);
                doc.Save(m_FileName);
            }
            // On the plain path the result stays No_Error, which is the same value as Ok, so a
            // completed write clears the flag. A failed encrypted write leaves the flag set for
            // the next close.
            if (result == SPResult.Ok)
                m_Modified = false;
            return result;
        }

        /// <summary>
        /// Private credentials keep their password in the user's own protection, shared ones
        /// encrypted with vSecureIT2.Encrypt, as the database store keeps them.
        /// </summary>
        private XmlElement WriteCredentials(XmlDocument doc, CredentialsParams c)
        {
            // WriteObject leaves out every field named Password, so the password element is added
            // here.
            XmlElement e = WriteObject(doc, "Credential", c);
            string password = null;
            // Example: a private set with bytes {1,2,3} writes "AQID", and a shared set writes its
            // stored encrypted text. A set that prompts for its password writes none.
            if (c.Private && c.Password != null)
                password = Convert.ToBase64String(c.Password);
            else if (!c.Private)
                m_SharedPasswords.TryGetValue(c.Id, out password);
            if (!c.PasswordPrompt && password != null)
                e.AppendChild(doc.CreateElement("Password")).InnerText = password;
            return e;
        }

        private CredentialsParams ReadCredentials(XmlElement e)
        {
            CredentialsParams c = (CredentialsParams)ReadObject(e, new CredentialsParams());
            // e["Password"] is the first child element with that name, or null if there is none.
            XmlElement pwd = e["Password"];
            // Private bytes go back on the item. A shared password stays in m_SharedPasswords
            // under the item's id, and the item gets none.
            if (pwd != null && c.Private)
                c.Password = Convert.FromBase64String(pwd.InnerText);
            else if (pwd != null)
                m_SharedPasswords[c.Id] = pwd.InnerText;
            return c;
        }

        /// <summary>
        /// Takes the password of shared credentials out of the item kept here.
        /// </summary>
        private void KeepPassword(CredentialsParams c)
        {
            // Removing first drops a stored password that no longer applies, for example when the
            // set now prompts or has become private.
            m_SharedPasswords.Remove(c.Id);
            if (!c.Private && !c.PasswordPrompt && c.Password != null)
                m_SharedPasswords[c.Id] = vSecureIT2.Encrypt(vSecureIT2.GetClearTextPassword(c.Password));
            // This runs on the stored clone, so the caller's object keeps its password while the
            // cached item holds none.
            if (!c.Private)
                c.Password = null;
        }

        /// <summary>
        /// A copy with the password of shared credentials in the current protection; one that
        /// can't be decrypted is flagged.
        /// </summary>
        private CredentialsParams CopyOf(CredentialsParams c)
        {
            // The clone keeps the cached item out of the caller's reach. With no stored entry,
            // Password stays as it was cloned.
            CredentialsParams copy = (CredentialsParams)c.Clone();
            string password;
            if (m_SharedPasswords.TryGetValue(c.Id, out password))
            {
                try
                {
                    copy.Password = vSecureIT2.SetClearTextPassword(vSecureIT2.Decrypt(password));
                }
                catch (Exception)
                {
                    // Any failure to decrypt or convert is caught here. Password stays as it was
                    // cloned, and only the flag tells the caller.
                    copy.DecryptionError = true;
                }
            }
            return copy;
        }

        /// <summary>
        /// Writes the public fields of value, and its groups of settings (fields or properties
        /// named *Params of a Params class), as child elements.
        /// </summary>
        private static XmlElement WriteObject(XmlDocument doc, string name, object value)
        {
            XmlElement e = doc.CreateElement(name);
            // A null value gives no element, so ReadObject keeps the new object's default for that
            // field. Password and DecryptionError are never written here.
            foreach (FieldInfo f in value.GetType().GetFields())
            {
                object v = f.GetValue(value);
                if (v == null || f.Name == "Password" || f.Name == "DecryptionError")
                    continue;
                // A field whose type is a class of the Params namespace, such as
                // FolderParams.SyncParams, becomes a nested element named after the field.
                if (IsParamsGroup(f.FieldType))
                    e.AppendChild(WriteObject(doc, f.Name, v));
                else
                    e.AppendChild(doc.CreateElement(f.Name)).InnerText = ToText(v);
            }
            foreach (PropertyInfo p in value.GetType().GetProperties())
            {
                // Only writable properties ending in Params whose type is a Params-namespace class
                // are written. A List property such as SecurityParams belongs to
                // System.Collections.Generic, so it is left out.
                if (p.CanWrite && p.Name.EndsWith("Params") && IsParamsGroup(p.PropertyType))
                    e.AppendChild(WriteObject(doc, p.Name, p.GetValue(value, null)));
            }
            return e;
        }

        private static object ReadObject(XmlElement e, object value)
        {
            Type t = value.GetType();
            // value is filled in place, so elements missing from the file keep what the
            // constructor set. Children with no matching field or property are skipped.
            foreach (XmlElement child in e.ChildNodes)
            {
                FieldInfo f = t.GetField(child.Name);
                PropertyInfo p = t.GetProperty(child.Name);
                // A field wins over a property of the same name, and Password is left to
                // ReadCredentials.
                if (f != null && f.Name != "Password")
                {
                    // The nested object already present, such as one made by a field initialiser,
                    // is filled. Otherwise a new one is created, which needs a public
                    // parameterless constructor.
                    if (IsParamsGroup(f.FieldType))
                        f.SetValue(value, ReadObject(child, f.GetValue(value) ?? Activator.CreateInstance(f.FieldType)));
                    else
                        f.SetValue(value, FromText(f.FieldType, child.InnerText));
                }
                else if (p != null && p.CanWrite && IsParamsGroup(p.PropertyType))
                    p.SetValue(value, ReadObject(child, p.GetValue(value, null) ?? Activator.CreateInstance(p.PropertyType)), null);
            }
            return value;
        }

        private static bool IsParamsGroup(Type t)
        {
            // Example: FolderSyncParams is a group. string and byte[] are classes too but belong
            // to System, so they are written as text.
            return t.IsClass && t.Namespace == typeof(FolderParams).Namespace;
        }

        private static string ToText(object v)
        {
            // Each branch has its mirror in FromText. RoundtripKind keeps the DateTime kind, so a
            // local time is written with its offset and read back as local.
            if (v is DateTime)
                return XmlConvert.ToString((DateTime)v, XmlDateTimeSerializationMode.RoundtripKind);
            if (v is bool)
                return XmlConvert.ToString((bool)v);
            if (v is byte[])
                return Convert.ToBase64String((byte[])v);
            // Enums come out as a name such as Inherit. Numbers use the invariant culture, so 1.5
            // never becomes "1,5".
            return Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static object FromText(Type t, string text)
        {
            if (t == typeof(string))
                return text;
            // Enum.Parse accepts any alias, so "NormalFolder" and "ConnectionFolder" both read as
            // 0.
            if (t.IsEnum)
                return Enum.Parse(t, text);
            if (t == typeof(DateTime))
                return XmlConvert.ToDateTime(text, XmlDateTimeSerializationMode.RoundtripKind);
            if (t == typeof(bool))
                return XmlConvert.ToBoolean(text);
            if (t == typeof(byte[]))
                return Convert.FromBase64String(text);
            // A Guid such as IconParams.Id was written in its standard hyphenated form and is
            // parsed back here.
            if (t == typeof(Guid))
                return new Guid(text);
            // Everything else, such as int, goes through Convert.ChangeType with the invariant
            // culture.
            return Convert.ChangeType(text, t, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// In a file of one sub tree, every root id stands for its one root.
        /// </summary>
        private int RootOf(int id)
        {
            // Example: in a sub tree file, -1 and -2 map to 0 while 5 stays 5. In a whole store
            // every id stays as it is.
            return (!m_WholeStore && id <= 0) ? 0 : id;
        }
        #endregion

        #region IStoreProvider: add / set / delete
        /// <summary>
        /// Creates the three root folders that are missing.
        /// </summary>
        public void Initialize(FolderParams rootFolderParams, FolderParams rootCredFolderParams, FolderParams rootAppFolderParams)
        {
            // The roots get ids 0, -1 and -2 and are their own parent. The methods that walk the
            // tree stop at an item whose Id equals its ParentId.
            EnsureLoaded();
            AddRoot(rootFolderParams, 0, 0, FolderTypes.ConnectionFolder);
            AddRoot(rootCredFolderParams, -1, -1, FolderTypes.CredFolder);
            AddRoot(rootAppFolderParams, -2, -2, FolderTypes.AppFolder);
        }

        private void AddRoot(FolderParams folderParams, int id, int parentId, FolderTypes folderType)
        {
            // A root that already exists is kept unchanged and nothing is written, so calling
            // Initialize again changes nothing.
            if (cp.GetFolderFromCache(id) != null)
                return;
            FolderParams root = (FolderParams)folderParams.Clone();
            root.Id = id;
            root.ParentId = parentId;
            root.FolderType = folderType;
            cp.SetFolderInCache(root);
            // With no connection open, each new root is written at once.
            Modified();
        }

        public int AddNewConnection(int parentItemId, ConnectionParams connParams)
        {
            EnsureLoaded();
            // The cache gets a clone, so later changes to connParams don't reach the store.
            ConnectionParams c = (ConnectionParams)connParams.Clone();
            // Id and order number both come from m_NextId, so the new item sorts after every item
            // added or moved before it. The caller's object gets the id and the unmapped parent
            // id, while the stored clone gets RootOf(parentItemId); in a sub tree file, -1 is
            // stored as 0.
            connParams.Id = c.Id = c.OrderNum = m_NextId++;
            connParams.ParentId = parentItemId;
            c.ParentId = RootOf(parentItemId);
            cp.SetConnectionInCache(c);
            Modified();
            return c.Id;
        }

        public int AddNewCredential(int parentItemId, CredentialsParams credsParams)
        {
            EnsureLoaded();
            CredentialsParams c = (CredentialsParams)credsParams.Clone();
            credsParams.Id = c.Id = c.OrderNum = m_NextId++;
            credsParams.ParentId = parentItemId;
            c.ParentId = RootOf(parentItemId);
            // Runs on the clone: the shared password moves, encrypted, into m_SharedPasswords, and
            // the caller's object keeps its own.
            KeepPassword(c);
            cp.SetCredentialsInCache(c);
            Modified();
            return c.Id;
        }

        public int AddNewFolder(int parentItemId, FolderParams folderParams)
        {
            EnsureLoaded();
            FolderParams f = (FolderParams)folderParams.Clone();
            folderParams.Id = f.Id = f.OrderNum = m_NextId++;
            folderParams.ParentId = parentItemId;
            f.ParentId = RootOf(parentItemId);
            cp.SetFolderInCache(f);
            Modified();
            return f.Id;
        }

        public int AddNewExternalApplication(int parentItemId, ExternalAppParams exAppParams)
        {
            EnsureLoaded();
            ExternalAppParams a = (ExternalAppParams)exAppParams.Clone();
            exAppParams.Id = a.Id = a.OrderNum = m_NextId++;
            exAppParams.ParentId = parentItemId;
            a.ParentId = RootOf(parentItemId);
            cp.SetExternalAppInCache(a);
            Modified();
            return a.Id;
        }

        /// <summary>
        /// The Set methods change an existing item; its place in the tree stays.
        /// </summary>
        public void SetConnection(int itemId, ConnectionParams connParams)
        {
            EnsureLoaded();
            ConnectionParams old = cp.GetConnectionFromCache(itemId);
            // An unknown id is ignored, with no error and no write.
            if (old == null)
                return;
            ConnectionParams c = (ConnectionParams)connParams.Clone();
            c.Id = itemId;
            // Parent and order number come from the stored item, whatever the caller's object
            // holds; moving and reordering use their own methods.
            c.ParentId = old.ParentId;
            c.OrderNum = old.OrderNum;
            cp.SetConnectionInCache(c);
            Modified();
        }

        public void SetCredentials(int itemId, CredentialsParams credsParams)
        {
            EnsureLoaded();
            CredentialsParams old = cp.GetCredentialsFromCache(itemId);
            if (old == null)
                return;
            CredentialsParams c = (CredentialsParams)credsParams.Clone();
            c.Id = itemId;
            c.ParentId = old.ParentId;
            c.OrderNum = old.OrderNum;
            // A shared password given here replaces the stored one. A null password, or a set that
            // now prompts, removes it.
            KeepPassword(c);
            cp.SetCredentialsInCache(c);
            Modified();
        }

        public void SetFolder(int itemId, FolderParams folderParams)
        {
            EnsureLoaded();
            FolderParams old = cp.GetFolderFromCache(itemId);
            if (old == null)
                return;
            FolderParams f = (FolderParams)folderParams.Clone();
            f.Id = itemId;
            f.ParentId = old.ParentId;
            f.OrderNum = old.OrderNum;
            cp.SetFolderInCache(f);
            Modified();
        }

        public void SetExternalApplication(int itemId, ExternalAppParams exAppParams)
        {
            EnsureLoaded();
            ExternalAppParams old = cp.GetExternalAppFromCache(itemId);
            if (old == null)
                return;
            ExternalAppParams a = (ExternalAppParams)exAppParams.Clone();
            a.Id = itemId;
            a.ParentId = old.ParentId;
            a.OrderNum = old.OrderNum;
            cp.SetExternalAppInCache(a);
            Modified();
        }

        public void SetAllCredentials(List<CredentialsParams> creds)
        {
            foreach (CredentialsParams cred in creds)
            {
                // Only private sets that keep a password are written back. Their ids must already
                // exist, or SetCredentials skips them.
                if (!cred.PasswordPrompt && cred.Private)
                    SetCredentials(cred.Id, cred);
            }
        }

        public void DeleteConnection(int itemId)
        {
            EnsureLoaded();
            // Modified runs even when no item had that id.
            cp.RemoveConnectionFromCache(itemId);
            Modified();
        }

        public void DeleteCredentials(int itemId)
        {
            EnsureLoaded();
            cp.RemoveCredentialsFromCache(itemId);
            Modified();
        }

        public void DeleteExternalApplication(int itemId)
        {
            EnsureLoaded();
            cp.RemoveExternalAppFromCache(itemId);
            Modified();
        }

        /// <summary>
        /// Deletes the folder with everything below it.
        /// </summary>
        public void DeleteFolder(int itemId)
        {
            EnsureLoaded();
            // Sub folders go first, each taking its own contents with it. The Id check keeps a
            // root, which is its own parent, from recursing into itself. Every level calls
            // Modified, so with no connection open the file is written once per deleted folder.
            foreach (FolderParams f in cp.CachedFolders.FindAll(f => f.ParentId == itemId && f.Id != itemId))
                DeleteFolder(f.Id);
            // Only items directly in this folder are removed here, since deeper ones went with
            // their folders above.
            cp.CachedConnections.RemoveAll(c => c.ParentId == itemId);
            cp.CachedCredentials.RemoveAll(c => c.ParentId == itemId);
            cp.CachedExternalApps.RemoveAll(a => a.ParentId == itemId);
            cp.RemoveFolderFromCache(itemId);
            Modified();
        }
        #endregion

        #region IStoreProvider: get
        public ConnectionParams GetConnection(int itemId)
        {
            return GetConnection(itemId, false);
        }

        public ConnectionParams GetConnection(int itemId, bool loadStructureDataOnly)
        {
            EnsureLoaded();
            ConnectionParams c = cp.GetConnectionFromCache(itemId);
            // Returns a copy with the inherited tab colour filled in, so changing it leaves the
            // cache alone.
            return c == null ? null : CopyOf(c);
        }

        public CredentialsParams GetCredentials(int itemId)
        {
            EnsureLoaded();
            // Ids of 0 and below give null without a lookup.
            if (itemId <= 0)
                return null;
            CredentialsParams c = cp.GetCredentialsFromCache(itemId);
            return c == null ? null : CopyOf(c);
        }

        public FolderParams GetFolder(int itemId)
        {
            return GetFolder(itemId, false);
        }

        /// <summary>
        /// A missing root folder is reported unless IgnoreErrorOnRootFolders is set.
        /// </summary>
        public FolderParams GetFolder(int itemId, bool loadStructureDataOnly)
        {
            EnsureLoaded();
            // -100 gives null at once, with no lookup and no message.
            if (itemId == -100)
                return null;
            FolderParams f = cp.GetFolderFromCache(itemId);
            if (f == null)
            {
                // Only a missing root (id 0 or below) is shown and logged; a missing ordinary
                // folder just gives null.
                if (itemId <= 0 && !m_IgnoreErrorOnRootFolders)
                    MessageHandler.ShowMessage(string.Format(Resources.MessageBox_FolderNotFound_Error, itemId), MessageTypes.Error, string.Empty, bLogError: true);
                return null;
            }
            return CopyOf(f);
        }

        public ExternalAppParams GetExternalApplication(int itemId)
        {
            EnsureLoaded();
            ExternalAppParams a = cp.GetExternalAppFromCache(itemId);
            return a == null ? null : (ExternalAppParams)a.Clone();
        }

        public List<ConnectionParams> GetSubConnections(int parentItemId)
        {
            return GetSubConnections(parentItemId, false);
        }

        public List<ConnectionParams> GetSubConnections(int parentItemId, bool loadStructureDataOnly)
        {
            EnsureLoaded();
            // The parent id is mapped with RootOf, so in a sub tree file asking for -1 lists the
            // items of root 0.
            return cp.GetConnectionListFromCache(RootOf(parentItemId)).ConvertAll(c => CopyOf(c));
        }

        /// <summary>
        /// While GetAllCredentialsForPwdChange is set, every credentials set is returned.
        /// </summary>
        public List<CredentialsParams> GetSubCredentials(int parentItemId)
        {
            EnsureLoaded();
            // With the flag set, the whole list is returned, every parent included. Each entry is
            // a copy with its shared password decrypted.
            List<CredentialsParams> list = m_GetAllCredentialsForPwdChange ? cp.CachedCredentials : cp.GetCredentialListFromCache(RootOf(parentItemId));
            return list.ConvertAll(c => CopyOf(c));
        }

        public List<FolderParams> GetSubFolders(int parentItemId, FolderTypes folderType)
        {
            EnsureLoaded();
            return cp.GetFolderListFromCache(RootOf(parentItemId), folderType).ConvertAll(f => CopyOf(f));
        }

        public List<ExternalAppParams> GetSubExternalApps(int parentItemId)
        {
            EnsureLoaded();
            return cp.GetExternalAppListFromCache(RootOf(parentItemId)).ConvertAll(a => (ExternalAppParams)a.Clone());
        }

        /// <summary>
        /// A copy with the tab colour its folders hand down.
        /// </summary>
        private ConnectionParams CopyOf(ConnectionParams c)
        {
            ConnectionParams copy = (ConnectionParams)c.Clone();
            // The colour is worked out from the parent folders on each read, so the stored value
            // is not what callers see.
            copy.GeneralParams.InheritedTabColor = GetTabColorFromParent(c.ParentId);
            return copy;
        }

        /// <summary>
        /// A copy with the tab colour and the sorting of its parent.
        /// </summary>
        private FolderParams CopyOf(FolderParams f)
        {
            FolderParams copy = (FolderParams)f.Clone();
            FolderParams parent = cp.GetFolderFromCache(f.ParentId);
            // A root, being its own parent, keeps its stored values. Every other folder takes
            // ParentSortAlpha from its parent's SortAlpha at read time.
            if (parent != null && f.Id != f.ParentId)
                copy.ParentSortAlpha = parent.SortAlpha;
            // Only connection folders get a computed colour; the other kinds keep their stored
            // value.
            if (f.FolderType == FolderTypes.ConnectionFolder && f.Id != f.ParentId)
                copy.InheritedTabColor = GetTabColorFromParent(f.ParentId);
            return copy;
        }

        /// <summary>
        /// Walks up past the folders that inherit their colour, to the root at the latest.
        /// </summary>
        private string GetTabColorFromParent(int parentItemId)
        {
            // Example: folder 7 set to Inherit inside folder 3 set to Custom with TabColor "B"
            // gives "B", and if 3 were Random it would give "Random". A root stops the walk even
            // when it inherits and then gives its own TabColor. A missing folder gives an empty
            // string.
            FolderParams folderParams = cp.GetFolderFromCache(parentItemId);
            while (folderParams != null && folderParams.TabColorStyle == TabColorStyle.Inherit && folderParams.Id != folderParams.ParentId)
                folderParams = cp.GetFolderFromCache(folderParams.ParentId);
            if (folderParams == null)
                return string.Empty;
            return folderParams.TabColorStyle == TabColorStyle.Random ? "Random" : folderParams.TabColor;
        }

        public ConnectionParams GetDefaultConnection()
        {
            EnsureLoaded();
            return m_DefaultConnection == null ? null : (ConnectionParams)m_DefaultConnection.Clone();
        }

        public int SetDefaultConnection(ConnectionParams connParams)
        {
            EnsureLoaded();
            // The caller's object is changed too. It gets no new id, and its own Id is returned.
            connParams.ParentId = -1;
            m_DefaultConnection = (ConnectionParams)connParams.Clone();
            Modified();
            return connParams.Id;
        }
        #endregion

        #region IStoreProvider: credentials
        /// <summary>
        /// Personal uses its own credentials; Default, or None with a default set, the default
        /// ones; anything else below a folder asks the folder.
        /// </summary>
        public int GetCredentialsUsedByHost(ConnectionParams connParam)
        {
            if (connParam == null)
                return 0;
            return GetCredentialsUsedByHost(connParam.CredentialsParams.CredentialsUsage, connParam.CredentialsParams.CredentialsId,
                                            connParam.CredentialsParams.DefaultCredId, connParam.Id, connParam.ParentId);
        }

        public int GetCredentialsUsedByHost(FolderParams folderParams)
        {
            if (folderParams == null)
                return 0;
            return GetCredentialsUsedByHost(folderParams.CredentialsUsage, folderParams.CredentialsId, folderParams.DefaultCredId,
                                            folderParams.Id, folderParams.ParentId);
        }

        public int GetCredentialsUsedByHost(int itemId, bool isConnection)
        {
            // The item is read through GetConnection or GetFolder, so a missing item gives 0 and a
            // missing root folder is also reported.
            return isConnection ? GetCredentialsUsedByHost(GetConnection(itemId, true)) : GetCredentialsUsedByHost(GetFolder(itemId, true));
        }

        private int GetCredentialsUsedByHost(CredentialsUsage credentialsUsage, int credentialsId, int defaultCredId, int id, int parentId)
        {
            // Example: connection 12 in folder 5 with Inherit asks folder 5, and folder 5 with
            // Personal and CredentialsId 20 gives 20.
            if (credentialsUsage == CredentialsUsage.Personal)
                return credentialsId;
            // None with a default id above 0 counts as Default.
            if (credentialsUsage == CredentialsUsage.Default || (credentialsUsage == CredentialsUsage.None && defaultCredId > 0))
                return defaultCredId;
            // A root, whose id equals its parentId, never goes further. None also asks the parent
            // when parentId is above 0, or is 0 with a positive own id. For example, None in
            // folder 5 with no default asks folder 5, while None under -1 gives 0.
            if (id != parentId && (credentialsUsage == CredentialsUsage.Inherit || parentId > 0 || (parentId == 0 && id > 0)))
                return GetCredentialsUsedByHost(GetFolder(parentId));
            return 0;
        }

        public List<int> GetConnectionsOfCredentials(int credentialsId)
        {
            EnsureLoaded();
            // Each connection's credentials are resolved, walking up its folders as needed. The
            // result lists the ids of the connections that end at credentialsId.
            return cp.CachedConnections.FindAll(c => GetCredentialsUsedByHost(c) == credentialsId).ConvertAll(c => c.Id);
        }

        /// <summary>
        /// The connections below the folder that take their credentials from it.
        /// </summary>
        public List<int> GetInheritedSubConnections(int parentItemId)
        {
            EnsureLoaded();
            // Only connections set to Inherit count, and only folders set to Inherit are descended
            // into, because a folder with its own setting supplies the credentials below it. The
            // id is used as given, without RootOf.
            List<int> ids = cp.GetConnectionListFromCache(parentItemId).FindAll(c => c.CredentialsParams.CredentialsUsage == CredentialsUsage.Inherit).ConvertAll(c => c.Id);
            foreach (FolderParams f in cp.GetFolderListFromCache(parentItemId, FolderTypes.ConnectionFolder))
            {
                if (f.CredentialsUsage == CredentialsUsage.Inherit)
                    ids.AddRange(GetInheritedSubConnections(f.Id));
            }
            return ids;
        }

        /// <summary>
        /// The file has one user, so there are no other users' credentials.
        /// </summary>
        public bool HasFolderPrivateCredsFromOtherUser(int parentItemId)
        {
            return false;
        }
        #endregion

        #region IStoreProvider: tree
        public int GetItemOrderNum(int itemId, ObjectTypes itemType)
        {
            // The id alone is searched across the four lists in this order, and an unknown id
            // gives 0.
            EnsureLoaded();
            ConnectionParams c = cp.GetConnectionFromCache(itemId);
            if (c != null)
                return c.OrderNum;
            CredentialsParams cr = cp.GetCredentialsFromCache(itemId);
            if (cr != null)
                return cr.OrderNum;
            ExternalAppParams a = cp.GetExternalAppFromCache(itemId);
            if (a != null)
                return a.OrderNum;
            FolderParams f = cp.GetFolderFromCache(itemId);
            return f != null ? f.OrderNum : 0;
        }

        public void SetIndexTableOrderNum(int itemId, int orderNum, ObjectTypes objectType)
        {
            EnsureLoaded();
            cp.ChangeItemOrderNum(itemId, orderNum, objectType);
            Modified();
        }

        public void SetIndexTableSort(int itemId, bool sortAlpha)
        {
            EnsureLoaded();
            // CacheProvider.SetSorting does not read the type argument, so the default value
            // serves.
            cp.SetSorting(default(ObjectTypes), itemId, sortAlpha);
            Modified();
        }

        public void SetSortingInCache(ObjectTypes parentType, int parentId, bool sorted)
        {
            EnsureLoaded();
            cp.SetSorting(parentType, parentId, sorted);
            Modified();
        }

        public void InheritTabColor(int parentId, FolderTypes type, string tabColor)
        {
            EnsureLoaded();
            // There is no Modified call here. The colours change only in the cache, and reads
            // compute the colour again from the folders anyway.
            cp.InheritTabColor(parentId, type, tabColor);
        }

        /// <summary>
        /// The moved item goes to the end of its new folder.
        /// </summary>
        public void MoveItem(int itemId, int parentItemId, ObjectTypes itemType, ObjectTypes parentObjectType)
        {
            EnsureLoaded();
            // Taking the next counter value as the order number puts the item last in its new
            // folder. With m_NextId at 40, the item gets 40 and the next new item gets 41.
            cp.MoveItem(itemId, RootOf(parentItemId), m_NextId++, itemType);
            Modified();
        }
        #endregion

        #region IStoreProvider: icons, history, counting
        public List<IconParams> GetIcons()
        {
            EnsureLoaded();
            // Returns a new list each time, holding the cached icon objects themselves; null icons
            // give an empty list.
            return new List<IconParams>(cp.CachedIcons ?? new List<IconParams>());
        }

        public void SetIcons(List<IconParams> icons)
        {
            EnsureLoaded();
            // The cache keeps its own list, so later changes to icons don't reach it.
            cp.CachedIcons = new List<IconParams>(icons);
            Modified();
        }

        /// <summary>
        /// The items are held here for good, so there is nothing to forget.
        /// </summary>
        public void ClearCache()
        {
        }

        public void ClearAll(bool includeSecurityGroups)
        {
            EnsureLoaded();
            // The roots go too, and Initialize can add them again. ClearCache sets the icons to
            // null, so they are set to an empty list right after. m_NextId is not reset, so ids
            // keep rising after a clear.
            cp.ClearCache();
            cp.CachedIcons = new List<IconParams>();
            m_SharedPasswords.Clear();
            m_History.Clear();
            m_DefaultConnection = null;
            Modified();
        }

        /// <summary>
        /// Drops the entries older than olderThanDate (DateTime.MinValue: none), then all but the
        /// newest maxItems (0: no limit).
        /// </summary>
        public void ClearHistory(int maxItems, DateTime olderThanDate)
        {
            EnsureLoaded();
            // Example: with olderThanDate set to DateTime.MinValue nothing is older, so no entry
            // goes; then 8 entries with maxItems 5 keep the 5 newest. The list is left newest
            // first and saved in that order.
            m_History.RemoveAll(h => h.ConnectionDate < olderThanDate);
            m_History.Sort((h1, h2) => h2.ConnectionDate.CompareTo(h1.ConnectionDate));
            if (maxItems > 0 && m_History.Count > maxItems)
                m_History.RemoveRange(maxItems, m_History.Count - maxItems);
            Modified();
        }

        public int GetNumberOfObjects(string type)
        {
            EnsureLoaded();
            switch (type)
            {
                case "Connection":
                    return cp.CachedConnections.Count;
                case "Credential":
                    return cp.CachedCredentials.Count;
                case "ExternalApp":
                    return cp.CachedExternalApps.Count;
                case "Folder":
                    // Only ids above 0 are counted, so the roots 0, -1 and -2 are left out.
                    return cp.CachedFolders.FindAll(f => f.FolderType == FolderTypes.ConnectionFolder && f.Id > 0).Count;
                case "CredFolder":
                    return cp.CachedFolders.FindAll(f => f.FolderType == FolderTypes.CredFolder && f.Id > 0).Count;
                case "AppFolder":
                    return cp.CachedFolders.FindAll(f => f.FolderType == FolderTypes.AppFolder && f.Id > 0).Count;
                default:
                    // Any other type name gives 0.
                    return 0;
            }
        }
        #endregion
    }
}
