using System;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace Telbetra.Framework
{
    /// <summary>
    /// Holds the one instance of <typeparamref name="T"/>. <see cref="SingletonBase{T}"/> and <see cref="Singleton{T}"/>
    /// derive from this class, so all three names reach the same instance for the same T.
    /// </summary>
    /// <typeparam name="T">The singleton type; a non-public parameterless constructor is enough.</typeparam>
    /// <typeparam name="TLazy">Always <see cref="Lazy{T}"/>; part of the name only.</typeparam>
    public class SingletonBase<T, TLazy> where T : class
    {
        private static readonly object s_Lock = new object();
        private static volatile T s_Instance;
        private static T s_Creating;
        private static EventHandler s_Create;

        static SingletonBase()
        {
            // The static constructor of T may set Factory; it must have run before the first instance is made.
            RuntimeHelpers.RunClassConstructor(typeof(T).TypeHandle);
        }

        /// <summary>
        /// Raised once after each new instance was created; sender is the instance.
        /// </summary>
        public static event EventHandler Create
        {
            add { lock (s_Lock) { s_Create += value; } }
            remove { lock (s_Lock) { s_Create -= value; } }
        }

        /// <summary>
        /// Raised on the instance when <see cref="DestroyInstance"/> removes it.
        /// </summary>
        public event EventHandler Destroy;

        /// <summary>
        /// Creates the instance from the arguments; when null, the non-public parameterless constructor is used.
        /// </summary>
        public static Func<object[], T> Factory { get; set; }

        /// <summary>
        /// The instance; created on first use.
        /// </summary>
        public static T Instance
        {
            get
            {
                T instance = s_Instance;
                if (instance != null)
                {
                    return instance;
                }

                return CreateCore(null);
            }
        }

        /// <summary>
        /// True when an instance exists.
        /// </summary>
        public static bool HasInstance
        {
            get { return s_Instance != null || s_Creating != null; }
        }

        /// <summary>
        /// Creates the instance with the given arguments (handed to <see cref="Factory"/> or the constructor).
        /// An existing instance is returned unchanged.
        /// </summary>
        public static T CreateInstance(params object[] args)
        {
            return CreateCore(args ?? new object[0]);
        }

        /// <summary>
        /// Raises <see cref="Destroy"/> on the instance and forgets it; the next access creates a new one.
        /// </summary>
        public static void DestroyInstance()
        {
            T instance;
            lock (s_Lock)
            {
                instance = s_Instance;
                s_Instance = null;
                // The handlers of the old instance must not run for the next one.
                s_Create = null;
            }

            var singleton = instance as SingletonBase<T, TLazy>;
            if (singleton != null && singleton.Destroy != null)
            {
                singleton.Destroy(instance, EventArgs.Empty);
            }
        }

        private static T CreateCore(object[] args)
        {
            lock (s_Lock)
            {
                if (s_Instance != null)
                {
                    return s_Instance;
                }

                // The Create handlers of the new instance may read Instance on this thread.
                if (s_Creating != null)
                {
                    return s_Creating;
                }

                T instance;
                if (Factory != null)
                {
                    instance = Factory(args);
                }
                else if (args == null || args.Length == 0)
                {
                    instance = (T)Activator.CreateInstance(typeof(T), true);
                }
                else
                {
                    instance = (T)Activator.CreateInstance(typeof(T), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, args, null);
                }

                if (instance == null)
                {
                    return null;
                }

                // Other threads wait until the Create handlers have filled the instance.
                s_Creating = instance;
                try
                {
                    if (s_Create != null)
                    {
                        s_Create(instance, EventArgs.Empty);
                    }
                }
                finally
                {
                    s_Creating = null;
                }

                s_Instance = instance;
                return instance;
            }
        }
    }

    /// <summary>
    /// Singleton base with one type argument; the same instance as <see cref="SingletonBase{T, TLazy}"/>.
    /// </summary>
    public class SingletonBase<T> : SingletonBase<T, Lazy<T>> where T : class
    {
    }

    /// <summary>
    /// Singleton base; the same instance as <see cref="SingletonBase{T}"/> and <see cref="SingletonBase{T, TLazy}"/>.
    /// </summary>
    public class Singleton<T> : SingletonBase<T> where T : class
    {
    }
}
