// Stand-in for DotRas (Windows Remote Access Service); no tunnel is made.
// Phone books are kept in memory, per path, for the life of the process; no file is read or written.

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

namespace DotRas
{
    public class RasPhoneBook : Component
    {
        // Entries of every phone book opened in this process, by path.
        private static readonly Dictionary<string, List<RasEntry>> books = new Dictionary<string, List<RasEntry>>(StringComparer.OrdinalIgnoreCase);

        public RasPhoneBook()
        {
        }

        public RasPhoneBook(IContainer container)
        {
            container.Add(this);
        }

        public bool EnableFileWatcher { get; set; }

        /// <summary>
        /// Nothing until Open is called.
        /// </summary>
        public RasEntryCollection Entries { get; private set; }

        /// <summary>
        /// Opens the all-users phone book, the one the dialers are pointed at; the flag is not used.
        /// </summary>
        public void Open(bool writable)
        {
            Open(GetPhoneBookPath(RasPhoneBookType.AllUsers));
        }

        public void Open(string phoneBookPath)
        {
            lock (books)
            {
                List<RasEntry> list;
                if (!books.TryGetValue(phoneBookPath, out list))
                {
                    list = new List<RasEntry>();
                    books.Add(phoneBookPath, list);
                }
                Entries = new RasEntryCollection(list);
            }
        }

        public static string GetPhoneBookPath(RasPhoneBookType phoneBookType)
        {
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Microsoft", "Network", "Connections", "Pbk", "rasphone.pbk");
        }

        internal static bool Contains(string phoneBookPath, string entryName)
        {
            lock (books)
            {
                List<RasEntry> list;
                return phoneBookPath != null && books.TryGetValue(phoneBookPath, out list) && new RasEntryCollection(list).Contains(entryName);
            }
        }

        internal static object Lock
        {
            get { return books; }
        }
    }

    public class RasEntryCollection
    {
        private readonly List<RasEntry> list;

        internal RasEntryCollection(List<RasEntry> list)
        {
            this.list = list;
        }

        public bool Contains(string name)
        {
            lock (RasPhoneBook.Lock)
            {
                return list.Exists(e => string.Equals(e.Name, name, StringComparison.OrdinalIgnoreCase));
            }
        }

        public bool Remove(string name)
        {
            lock (RasPhoneBook.Lock)
            {
                return list.RemoveAll(e => string.Equals(e.Name, name, StringComparison.OrdinalIgnoreCase)) > 0;
            }
        }

        public void Add(RasEntry entry)
        {
            lock (RasPhoneBook.Lock)
            {
                if (Contains(entry.Name))
                {
                    throw new ArgumentException("The phone book already has an entry named '" + entry.Name + "'.");
                }
                list.Add(entry);
            }
        }

        public void Clear()
        {
            lock (RasPhoneBook.Lock)
            {
                list.Clear();
            }
        }
    }
}
