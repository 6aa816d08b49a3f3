using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Collections;

namespace CITAD.Common
{
    /// <summary>
    /// Ordered list of string keys kept in the session under SessionName, used to step to the next
    /// or previous item. HttpContext.Current must carry session state at construction and on every
    /// change.
    /// </summary>
    public class CITADSession
    {
        #region properties
        private string _SessionName;
        public string SessionName
        {
            set { _SessionName = value; }
            get { return _SessionName; }
        }
        public Int32 Count
        {
            get { return _ListSession.Count; }
        }
        private ArrayList _ListSession = new ArrayList();
        #endregion

        #region contructors
        /// <summary>
        /// Initialize all the required properties
        /// </summary>
        /// <param name="i_SessionName">SessionName</param>
        public CITADSession(string i_SessionName)
        {
            // Instances built with the same name share one list. The first stores a new list, and
            // later ones pick up the stored one.
            this.SessionName = i_SessionName;
            if (HttpContext.Current.Session[i_SessionName] == null)
            {
                HttpContext.Current.Session[i_SessionName] = _ListSession;
            }
            else
            {
                // The value stored under this name must be an ArrayList, otherwise the cast
                // throws.
                _ListSession = (ArrayList)HttpContext.Current.Session[SessionName];
            }
        }

        #endregion

        #region Method
        /// <summary>
        /// Throws for an index outside 0..Count-1.
        /// </summary>
        public string Item(int index)
        {
            return ((string)_ListSession[index]);
        }
        /// <summary>
        /// Adding an item to arrayList
        /// </summary>
        /// <param name="item">item</param>
        public void Add(string item)
        {
            // Items stay unique; adding one that is already present does nothing.
            if (!_ListSession.Contains(item))
            {
                _ListSession.Add(item);
                // Writing back after each change keeps the session entry pointing at this list.
                HttpContext.Current.Session[SessionName] = _ListSession;
            }
        }

        /// <summary>
        /// Deleting the first occurrence of a specific object from the ArrayList
        /// </summary>
        /// <param name="item">item</param>
        public void Remove(string item)
        {
            _ListSession.Remove(item);
            HttpContext.Current.Session[SessionName] = _ListSession;
        }

        /// <summary>
        /// Remove item from the ArrayList
        /// </summary>
        /// <param name="index">Removed index</param>
        public void RemoveAt(int index)
        {
            _ListSession.RemoveAt(index);
            HttpContext.Current.Session[SessionName] = _ListSession;
        }

        /// <summary>
        ///  Returns the index of the first occurrence of a value in the ArrayList
        /// </summary>
        /// <param name="item">item</param>
        /// <returns></returns>
        public int IndexOf(string item)
        {
            return (_ListSession.IndexOf(item));
        }
        /// <summary>
        /// Add some items to arrayList
        /// </summary>
        /// <param name="index">Insert index</param>
        /// <param name="item">Inserted/Added items</param>
        public void Insert(int index, string item)
        {
            // Inserting an item that is already present does nothing and leaves it where it was;
            // Reposition moves it. index may range from 0 to Count.
            if (!_ListSession.Contains(item))
            {
                _ListSession.Insert(index, item);
                HttpContext.Current.Session[SessionName] = _ListSession;
            }
        }
        /// <summary>
        /// Determining whether an element is in the ArrayList
        /// </summary>
        /// <param name="item">item</param>
        /// <returns></returns>
        public bool Contains(string item)
        {
            return _ListSession.Contains(item);
        }

        /// <summary>
        /// Remove all items from here
        /// </summary>
        public void Clear()
        {
            _ListSession.Clear();
            HttpContext.Current.Session[SessionName] = _ListSession;
        }

        /// <summary>
        /// Return the next item in ArrayList
        /// </summary>
        /// <param name="item">current item</param>
        /// <returns></returns>
        public string NextItem(string item)
        {
            string strNextItem = "";

            if (_ListSession.Count > 0)
            {
                // With a single item the input is returned, even when it is not that item.
                if (_ListSession.Count == 1)
                {
                    strNextItem = item;
                }
                else
                {
                    // Navigation wraps around: in [A, B, C] the next item after C is A.
                    int current = this.IndexOf(item);
                    // An item not in the list gives an empty string, the same as an empty list.
                    if (current == -1)
                        strNextItem = "";
                    else
                        if (current == _ListSession.Count - 1)
                            strNextItem = (string)_ListSession[0];
                        else
                            strNextItem = (string)_ListSession[current + 1];
                }
            }
            return strNextItem;
        }

        /// <summary>
        /// Return the previous item in ArrayList
        /// </summary>
        /// <param name="item">current item</param>
        /// <returns></returns>
        public string PreviousItem(string item)
        {
            string strPreviousItem = "";

            if (_ListSession.Count > 0)
            {
                if (_ListSession.Count == 1)
                {
                    strPreviousItem = item;
                }
                else
                {
                    // Wraps the other way: in [A, B, C] the item before A is C. An unknown item
                    // gives "".
                    int current = this.IndexOf(item);
                    if (current == -1)
                        strPreviousItem = "";
                    else
                        if (current == 0)
                            strPreviousItem = (string)_ListSession[_ListSession.Count - 1];
                        else
                            strPreviousItem = (string)_ListSession[current - 1];
                }
            }
            return strPreviousItem;
        }

        /// <summary>
        /// Re-position item in ArrayList
        /// </summary>
        /// <param name="item">item</param>
        /// <param name="index">New index</param>
        public void Reposition(string item, int index)
        {
            try
            {
                // Removing first shifts later items down, so index counts positions after the
                // removal. Reposition("A", 2) on [A, B, C] gives [B, C, A]. An item not in the
                // list is simply inserted.
                _ListSession.Remove(item);

                // index must lie within 0..Count after the removal, otherwise Insert throws with
                // the item already removed.
                _ListSession.Insert(index, item);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Drops the session entry, so later instances with the same name start empty. This
        /// instance still holds its reference to the old list.
        /// </summary>
        public void Dispose()
        {
            HttpContext.Current.Session.Remove(this._SessionName);
        }
        #endregion
    }
}
