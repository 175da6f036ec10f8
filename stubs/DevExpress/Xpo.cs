// Stand-in for DevExpress's ORM (XPO), which NuGet does not serve: a unit of work, its nested one
// and persistent objects, held in memory, with only the members that the plug-in calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace DevExpress.Xpo
{
    public class Session
    {
        private readonly List<XPBaseObject> mStored = new List<XPBaseObject>();

        /// <summary>The session that holds the stored objects: this one, or the root of a nested one.</summary>
        protected internal virtual Session Root
        {
            get { return this; }
        }

        internal IEnumerable<XPBaseObject> Stored
        {
            get { return Root.mStored; }
        }

        public T GetObjectByKey<T>(object key) where T : XPBaseObject
        {
            return Stored.OfType<T>().FirstOrDefault(o => Equals(o.GetMemberValue(o.KeyMemberName), key));
        }

        internal virtual void Created(XPBaseObject anObject)
        {
        }

        /// <summary>Stores the object at once and tells it so.</summary>
        internal void Store(XPBaseObject anObject)
        {
            if (!Root.mStored.Contains(anObject)) Root.mStored.Add(anObject);
            anObject.OnSaved();
        }
    }

    /// <summary>Keeps the objects created in it until CommitChanges stores them.</summary>
    public class UnitOfWork : Session, IDisposable
    {
        protected readonly List<XPBaseObject> mCreated = new List<XPBaseObject>();

        internal override void Created(XPBaseObject anObject)
        {
            mCreated.Add(anObject);
        }

        public NestedUnitOfWork BeginNestedUnitOfWork()
        {
            return new NestedUnitOfWork(this);
        }

        public virtual void CommitChanges()
        {
            foreach (var anObject in mCreated.ToList()) Store(anObject);
            mCreated.Clear();
        }

        public void Dispose()
        {
            mCreated.Clear();
        }
    }

    /// <summary>Commits into its parent unit of work, not into the store.</summary>
    public class NestedUnitOfWork : UnitOfWork
    {
        private readonly UnitOfWork mParent;

        public NestedUnitOfWork(UnitOfWork parent)
        {
            mParent = parent;
        }

        protected internal override Session Root
        {
            get { return mParent.Root; }
        }

        public override void CommitChanges()
        {
            foreach (var anObject in mCreated) mParent.Created(anObject);
            mCreated.Clear();
        }
    }

    public class XPBaseObject
    {
        private readonly Dictionary<string, object> mValues = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public XPBaseObject(Session session)
        {
            Session = session;
            session.Created(this);
        }

        public Session Session { get; private set; }

        /// <summary>The member that GetObjectByKey compares.</summary>
        protected internal virtual string KeyMemberName
        {
            get { return "Oid"; }
        }

        public object GetMemberValue(string name)
        {
            object value;
            return mValues.TryGetValue(name, out value) ? value : null;
        }

        public T GetMemberValue<T>(string name)
        {
            return (T)GetMemberValue(name);
        }

        public void SetMemberValue(string name, object value)
        {
            mValues[name] = value;
        }

        public void Save()
        {
            Session.Store(this);
        }

        protected internal virtual void OnSaved()
        {
        }
    }

    /// <summary>The stored objects of one class.</summary>
    public class XPCollection<T> : IEnumerable<T> where T : XPBaseObject
    {
        private readonly Session mSession;

        public XPCollection(Session session)
        {
            mSession = session;
        }

        public IEnumerator<T> GetEnumerator()
        {
            return mSession.Stored.OfType<T>().ToList().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
