// Part of the QUAVOVEXMultiplayerManager stand-in (see Interfaces.cs): the binary-file manager.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

namespace QUAVOVEXMultiplayerManager
{
    internal sealed class CheckoutRecord : ICheckoutItem, IBinaryFileItem, ICheckedOutItem
    {
        public Guid ID { get; set; }
        public Guid ObjectID => ID;
        public Guid EntityId => ID;
        public Guid ItemID => ID;
        public Guid ParentID { get; set; }
        public string Notation { get; set; }
        public string Title { get; set; }
        public string User { get; set; }
        public string MachineName { get; set; }
        public DateTime? LastModified { get; set; }
        public DateTime TimeStamp => LastModified ?? DateTime.MinValue;
        public int LockCount { get; set; }
        public CheckoutAction ActionType { get; set; }
        public string TypeIdentifier { get; set; }
        public int ItemType { get; set; }

        public void CopyFrom(CheckoutRecord other)
        {
            if (other == null)
            {
                User = null; MachineName = null; LastModified = null; LockCount = 0;
                ActionType = CheckoutAction.None;
                return;
            }
            ParentID = other.ParentID; User = other.User; MachineName = other.MachineName;
            LastModified = other.LastModified; LockCount = other.LockCount; ActionType = other.ActionType;
            TypeIdentifier = other.TypeIdentifier; ItemType = other.ItemType;
            if (string.IsNullOrEmpty(Notation)) Notation = other.Notation;
            if (string.IsNullOrEmpty(Title)) Title = other.Title;
        }

        public CheckoutRecord Copy() { var c = new CheckoutRecord { ID = ID, Notation = Notation, Title = Title }; c.CopyFrom(this); return c; }

        public void Write(BinaryWriter w)
        {
            w.Write(ID.ToByteArray()); w.Write(ParentID.ToByteArray());
            BinaryStore.WriteString(w, Notation); BinaryStore.WriteString(w, Title);
            BinaryStore.WriteString(w, User); BinaryStore.WriteString(w, MachineName);
            w.Write(LastModified.HasValue ? LastModified.Value.Ticks : 0L);
            w.Write(LockCount); w.Write((int)ActionType);
            BinaryStore.WriteString(w, TypeIdentifier); w.Write(ItemType);
        }

        public static CheckoutRecord Read(BinaryReader r)
        {
            var c = new CheckoutRecord { ID = new Guid(r.ReadBytes(16)), ParentID = new Guid(r.ReadBytes(16)) };
            c.Notation = BinaryStore.ReadString(r); c.Title = BinaryStore.ReadString(r);
            c.User = BinaryStore.ReadString(r); c.MachineName = BinaryStore.ReadString(r);
            long ticks = r.ReadInt64(); c.LastModified = ticks == 0 ? (DateTime?)null : new DateTime(ticks);
            c.LockCount = r.ReadInt32(); c.ActionType = (CheckoutAction)r.ReadInt32();
            c.TypeIdentifier = BinaryStore.ReadString(r); c.ItemType = r.ReadInt32();
            return c;
        }
    }

    internal sealed class FlagRecord : IFlagItem, IBinaryFileItem
    {
        public BinaryFlagType FlagType { get; set; }
        public string User { get; set; }
        public string MachineName { get; set; }
        public DateTime TimeStamp { get; set; }
        public string Text { get; set; }

        public void Write(BinaryWriter w)
        {
            w.Write((int)FlagType); BinaryStore.WriteString(w, User); BinaryStore.WriteString(w, MachineName);
            w.Write(TimeStamp.Ticks); BinaryStore.WriteString(w, Text);
        }

        public static FlagRecord Read(BinaryReader r)
        {
            return new FlagRecord
            {
                FlagType = (BinaryFlagType)r.ReadInt32(), User = BinaryStore.ReadString(r),
                MachineName = BinaryStore.ReadString(r), TimeStamp = new DateTime(r.ReadInt64()), Text = BinaryStore.ReadString(r)
            };
        }
    }

    /// <summary>Reads and rewrites one binary file of records under an exclusive lock.</summary>
    internal static class BinaryStore
    {
        private const int Magic = 0x4D504D51; // "QMPM"

        public static void WriteString(BinaryWriter w, string s)
        {
            w.Write(s != null);
            if (s != null) w.Write(s);
        }

        public static string ReadString(BinaryReader r) => r.ReadBoolean() ? r.ReadString() : null;

        public static List<T> ReadAll<T>(string path, Func<BinaryReader, T> read)
        {
            return Change(path, read, null, list => list.ToList());
        }

        /// <summary>Runs change over the file's records; the records are written back when write is given.</summary>
        public static TResult Change<T, TResult>(string path, Func<BinaryReader, T> read, Action<BinaryWriter, T> write, Func<List<T>, TResult> change)
        {
            for (int attempt = 0; ; attempt++)
            {
                try
                {
                    using (var stream = new FileStream(path, FileMode.OpenOrCreate,
                        write == null ? FileAccess.Read : FileAccess.ReadWrite, write == null ? FileShare.Read : FileShare.None))
                    {
                        var list = new List<T>();
                        if (stream.Length > 0)
                        {
                            var r = new BinaryReader(stream);
                            if (r.ReadInt32() != Magic) throw new InvalidDataException("Not a check-out file: " + path);
                            int count = r.ReadInt32();
                            for (int i = 0; i < count; i++) list.Add(read(r));
                        }
                        TResult result = change(list);
                        if (write != null)
                        {
                            stream.SetLength(0);
                            var w = new BinaryWriter(stream);
                            w.Write(Magic); w.Write(list.Count);
                            foreach (var item in list) write(w, item);
                            w.Flush();
                        }
                        return result;
                    }
                }
                catch (IOException) when (attempt < 100)
                {
                    Thread.Sleep(20);
                }
            }
        }
    }

    internal sealed class BinaryMultiplayerManager : IMultiplayerManager
    {
        private readonly string _checkoutFile;
        private readonly string _flagFile;
        private readonly Func<string> _currentUser;
        private bool _closed;
        private FileSystemWatcher _watcher;
        private DateTime _knownWriteTime;
        private FileOutOfDateEventHandler _fileOutOfDate;
        private FileCheckOutChangedEventHandler _checkOutChanged;

        public BinaryMultiplayerManager(string specificationFile, Func<string> currentUser)
        {
            if (string.IsNullOrEmpty(specificationFile)) throw new ArgumentNullException(nameof(specificationFile));
            SpecificationFile = specificationFile;
            _checkoutFile = specificationFile + ".checkouts";
            _flagFile = specificationFile + ".flags";
            _currentUser = currentUser;
        }

        private string SpecificationFile { get; }

        public string CurrentUser
        {
            get
            {
                string user = _currentUser?.Invoke();
                return string.IsNullOrEmpty(user) ? Environment.UserName : user;
            }
        }

        public bool IsClosed => _closed || !File.Exists(SpecificationFile);

        public event FileOutOfDateEventHandler FileOutOfDate
        {
            add { _fileOutOfDate += value; StartWatching(); }
            remove { _fileOutOfDate -= value; }
        }

        public event FileCheckOutChangedEventHandler FileCheckOutChangedHandler
        {
            add { _checkOutChanged += value; StartWatching(); }
            remove { _checkOutChanged -= value; }
        }

        private bool IsMine(CheckoutRecord r) => r.User == CurrentUser && r.MachineName == Environment.MachineName;
        private bool IsMine(FlagRecord f) => f.User == CurrentUser && f.MachineName == Environment.MachineName;

        private TResult ChangeCheckouts<TResult>(Func<List<CheckoutRecord>, TResult> change) =>
            BinaryStore.Change(_checkoutFile, CheckoutRecord.Read, (w, c) => c.Write(w), change);

        private List<CheckoutRecord> ReadCheckouts() => BinaryStore.ReadAll(_checkoutFile, CheckoutRecord.Read);

        private TResult ChangeFlags<TResult>(Func<List<FlagRecord>, TResult> change) =>
            BinaryStore.Change(_flagFile, FlagRecord.Read, (w, f) => f.Write(w), change);

        private List<FlagRecord> ReadFlags() => BinaryStore.ReadAll(_flagFile, FlagRecord.Read);

        private CheckoutRecord NewRecord(Guid id, string notation, CheckoutAction action) => new CheckoutRecord
        {
            ID = id, Notation = notation, User = CurrentUser, MachineName = Environment.MachineName,
            LastModified = DateTime.Now, LockCount = 1, ActionType = action
        };

        private static CheckoutRecord AsRecord(ICheckoutItem item) =>
            item as CheckoutRecord ?? new CheckoutRecord { ID = item.ID, Notation = item.Notation, Title = item.Title };

        public void InitializeLoggedInNum()
        {
            _closed = false;
            ChangeFlags(flags =>
            {
                flags.RemoveAll(f => f.FlagType == BinaryFlagType.ActiveUser && IsMine(f));
                flags.Add(new FlagRecord { FlagType = BinaryFlagType.ActiveUser, User = CurrentUser, MachineName = Environment.MachineName, TimeStamp = DateTime.Now });
                return true;
            });
            if (File.Exists(SpecificationFile)) _knownWriteTime = File.GetLastWriteTime(SpecificationFile);
        }

        public void Close()
        {
            if (_closed) return;
            _closed = true;
            if (_watcher != null) { _watcher.Dispose(); _watcher = null; }
            if (File.Exists(_flagFile)) ChangeFlags(flags => flags.RemoveAll(f => f.FlagType == BinaryFlagType.ActiveUser && IsMine(f)));
        }

        public ICheckoutItem CreateCheckoutItem(Guid id, string notation) =>
            new CheckoutRecord { ID = id, Notation = notation, ActionType = CheckoutAction.None };

        /// <summary>Checks out each item to the current user; an item that another user holds comes back with that user.</summary>
        public IEnumerable<ICheckoutItem> DoCheckout(IEnumerable<ICheckoutItem> items) => Checkout(items, CheckoutAction.Checkout);

        private List<ICheckoutItem> Checkout(IEnumerable<ICheckoutItem> items, CheckoutAction action)
        {
            var requested = items.Select(AsRecord).ToList();
            ChangeCheckouts(stored =>
            {
                foreach (var item in requested)
                {
                    var rec = stored.FirstOrDefault(s => s.ID == item.ID);
                    if (rec == null)
                    {
                        rec = NewRecord(item.ID, item.Notation, action);
                        rec.Title = item.Title;
                        stored.Add(rec);
                    }
                    else if (IsMine(rec))
                    {
                        rec.LockCount += 1;
                        rec.LastModified = DateTime.Now;
                        if (rec.ActionType == CheckoutAction.None || action == CheckoutAction.Exclusive) rec.ActionType = action;
                    }
                    item.CopyFrom(rec);
                }
                return true;
            });
            return requested.Cast<ICheckoutItem>().ToList();
        }

        /// <summary>Releases one lock of each item the current user holds (all of them when force is set).</summary>
        public IEnumerable<ICheckoutItem> DoCheckin(IEnumerable<ICheckoutItem> items, bool force = false)
        {
            var requested = items.Select(AsRecord).ToList();
            ChangeCheckouts(stored =>
            {
                foreach (var item in requested)
                {
                    var rec = stored.FirstOrDefault(s => s.ID == item.ID);
                    if (rec != null && (IsMine(rec) || force))
                    {
                        rec.LockCount -= 1;
                        if (rec.LockCount <= 0 || force)
                        {
                            stored.Remove(rec);
                            rec = null;
                        }
                    }
                    item.CopyFrom(rec);
                }
                return true;
            });
            return requested.Cast<ICheckoutItem>().ToList();
        }

        public void DoExclusiveCheckout(IEnumerable<ICheckoutItem> items) => Checkout(items, CheckoutAction.Exclusive);

        public void DoExclusiveCheckin() =>
            ChangeCheckouts(stored => stored.RemoveAll(s => s.ActionType == CheckoutAction.Exclusive && IsMine(s)));

        public ICheckoutItem GetCheckoutInformation(ICheckoutItem item) => ReadCheckouts().FirstOrDefault(s => s.ID == item.ID);

        /// <summary>The record of id when the current user holds it on this machine, else Nothing.</summary>
        public ICheckoutItem GetItem(Guid id) => ReadCheckouts().FirstOrDefault(s => s.ID == id && IsMine(s));

        public IEnumerable<ICheckoutItem> GetItems() => ReadCheckouts();

        public IEnumerable<ICheckoutItem> GetItemsByNotation(string notation, CheckoutAction action) =>
            ReadCheckouts().Where(s => s.Notation == notation && (action == CheckoutAction.None || s.ActionType == action)).ToList();

        public IEnumerable<ICheckoutItem> GetAllCheckoutItemsForCurrentUser() => ReadCheckouts().Where(IsMine).ToList();

        public IEnumerable<ICheckoutItem> GetAllCheckoutsForOtherUsers(IEnumerable<Guid> ids)
        {
            var wanted = new HashSet<Guid>(ids);
            return ReadCheckouts().Where(s => wanted.Contains(s.ID) && !IsMine(s)).ToList();
        }

        public IEnumerable<ICheckedOutItem> GetCheckedOutItems() =>
            ReadCheckouts().Where(s => s.ActionType != CheckoutAction.Create).ToList();

        /// <summary>Records a new clause (as a pending creation, or checked out) and returns the records of its notation.</summary>
        public IQueryable<ICheckoutItem> AddClause(Guid entityId, Guid parentEntity, string notation, string suffix, bool checkout)
        {
            ChangeCheckouts(stored =>
            {
                stored.RemoveAll(s => s.ID == entityId && entityId != Guid.Empty);
                var rec = NewRecord(entityId, notation, checkout ? CheckoutAction.Checkout : CheckoutAction.Create);
                rec.ParentID = parentEntity;
                rec.TypeIdentifier = suffix;
                stored.Add(rec);
                return true;
            });
            return GetItemsByNotation(notation, CheckoutAction.None).AsQueryable();
        }

        public void RemoveClause(Guid entityId, Guid parentEntity, string notation) =>
            ChangeCheckouts(stored => stored.RemoveAll(s => s.ID == entityId));

        /// <summary>(entity, parent) pairs of the records held on the given entities.</summary>
        public List<Tuple<Guid, Guid>> ConfirmActionItems(List<Guid> entityIds)
        {
            var wanted = new HashSet<Guid>(entityIds);
            return ReadCheckouts().Where(s => wanted.Contains(s.ID)).Select(s => Tuple.Create(s.ID, s.ParentID)).ToList();
        }

        /// <summary>Drops the pending-creation records of the given entities once they are saved.</summary>
        public void CleanUpActionItems(List<Guid> entityIds)
        {
            if (entityIds == null || entityIds.Count == 0) return;
            var wanted = new HashSet<Guid>(entityIds);
            ChangeCheckouts(stored => stored.RemoveAll(s => s.ActionType == CheckoutAction.Create && wanted.Contains(s.ID)));
        }

        /// <summary>The highest type identifier (A..Z, AA..) recorded for the item's notation, or "".</summary>
        public string GetLastTypeIndentifier(ICheckoutItem item) =>
            ReadCheckouts().Where(s => s.Notation == item.Notation && !string.IsNullOrEmpty(s.TypeIdentifier))
                .Select(s => s.TypeIdentifier).OrderBy(t => t.Length).ThenBy(t => t, StringComparer.Ordinal).LastOrDefault() ?? "";

        /// <summary>Sets the flag for the current user; False when another user holds it and overwrite is not set.</summary>
        public bool CreateFlag(BinaryFlagType flagType, bool overwrite) => ChangeFlags(flags =>
        {
            var existing = flags.FirstOrDefault(f => f.FlagType == flagType);
            if (existing != null && !IsMine(existing) && !overwrite) return false;
            if (existing != null) flags.Remove(existing);
            flags.Add(new FlagRecord { FlagType = flagType, User = CurrentUser, MachineName = Environment.MachineName, TimeStamp = DateTime.Now });
            return true;
        });

        public IFlagItem GetFlag(BinaryFlagType flagType) => ReadFlags().FirstOrDefault(f => f.FlagType == flagType);

        public void RemoveFlag(BinaryFlagType flagType) =>
            ChangeFlags(flags => flags.RemoveAll(f => f.FlagType == flagType && IsMine(f)));

        public IEnumerable<IFlagItem> GetFlagItems() => ReadFlags();

        private void StartWatching()
        {
            if (_watcher != null) return;
            string dir = Path.GetDirectoryName(Path.GetFullPath(SpecificationFile));
            if (!Directory.Exists(dir)) return;
            if (File.Exists(SpecificationFile) && _knownWriteTime == default(DateTime)) _knownWriteTime = File.GetLastWriteTime(SpecificationFile);
            _watcher = new FileSystemWatcher(dir) { NotifyFilter = NotifyFilters.LastWrite | NotifyFilters.Size };
            _watcher.Changed += OnChanged;
            _watcher.EnableRaisingEvents = true;
        }

        private void OnChanged(object sender, FileSystemEventArgs e)
        {
            if (_closed) return;
            string full = Path.GetFullPath(e.FullPath);
            if (full == Path.GetFullPath(_checkoutFile))
            {
                _checkOutChanged?.Invoke();
            }
            else if (full == Path.GetFullPath(SpecificationFile))
            {
                DateTime written = File.GetLastWriteTime(SpecificationFile);
                if (written == _knownWriteTime) return;
                _knownWriteTime = written;
                var last = GetFlag(BinaryFlagType.LastTransaction);
                _fileOutOfDate?.Invoke(written, last == null ? "" : last.User + " (" + last.MachineName + ")");
            }
        }
    }
}
