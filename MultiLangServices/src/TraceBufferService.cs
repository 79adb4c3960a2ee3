using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace MultiLangServices
{
    public class TraceItem
    {
        public string Description { get; set; }
        public DateTime TimeStamp { get; set; }
    }

    /// <summary>
    /// This is a singleton memory based list of trace events with a maximum length of
    /// 20'000 items.
    /// </summary>
    public class TraceBufferService
    {
        private const int MAX_ITEMS = 20000;
        private static TraceBufferService _Service = null;

        public static TraceBufferService GetService()
        {
            if (_Service == null)
            {
                _Service = new TraceBufferService();
            }
            return _Service;
        }

        /// <summary>
        /// Returns a read-only collection of the internal buffer
        /// </summary>
        public ReadOnlyCollection<TraceItem> Items
        {
            get
            {
                return internalList.AsReadOnly();
            }
        }

        List<TraceItem> internalList = new List<TraceItem>();

        /// <summary>
        /// The service is implemented as a singleton.
        /// </summary>
        private TraceBufferService()
        {
        }
        /// <summary>
        /// Adds a message to the buffer and if the maximum lenght is exceeded, the first item is removed.
        /// </summary>
        /// <param name="Message"></param>
        public void Add(string Message)
        {
            if (internalList.Count > MAX_ITEMS)
            {
                internalList.RemoveAt(0);
            }
            TraceItem i = new TraceItem() { Description = Message, TimeStamp = DateTime.Now };
            internalList.Add(i);
        }
    }
}
