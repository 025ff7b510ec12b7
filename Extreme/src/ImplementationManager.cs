using System;
using System.Collections.Generic;
using System.Linq;

namespace Extreme
{
    /// <summary>
    /// Provides information about added implementations.
    /// </summary>
    /// <typeparam name="T">
    /// <see cref="IImplementation" />-derived type whose implementations to return.
    /// </typeparam>
    public class ImplementationEventArgs<T> : EventArgs
        where T: IImplementation
    {
        /// <summary>
        /// Backing field for Implementation; it is set only by the constructor.
        /// </summary>
        private T implementation;

        public ImplementationEventArgs(T implementation)
        {
            Implementation = implementation;
        }

        /// <summary>
        /// Provides access to the added implementation.
        /// </summary>
        public T Implementation { get => this.implementation; private set => this.implementation = value; }
    }

    /// <summary>
    /// Manages the installed implementations of a math interface.
    /// </summary>
    /// <typeparam name="T">
    /// <see cref="IImplementation" />-derived type whose implementations to manage.
    /// </typeparam>
    public class ImplementationManager<T>
        where T: IImplementation
    {
        /// <summary>
        /// State is static per closed type, so each interface T has its own list and current
        /// selection.
        /// </summary>
        private static bool initialized = false;
        private static T current;
        private static List<T> implementations;
        private static object syncRoot = new object();

        private static event ImplementationEventHandler<T> addedImplementation;

        /// <summary>
        /// Event that is raised if a new implementation is added.
        /// </summary>
        public static event ImplementationEventHandler<T> AddedImplementation
        {
            add
            {
                addedImplementation += value;
            }
            remove
            {
                addedImplementation -= value;
            }
        }

        internal static bool IsInitialized => initialized;

        /// <summary>
        /// Duplicates are ignored, and the event fires only for a newly added implementation. If
        /// the list does not exist yet, EnsureInitialized is run first.
        /// </summary>
        public static void AddImplementation(T implementation)
        {
            if (implementations == null) EnsureInitialized();
            if (!implementations.Contains(implementation))
            {
                implementations.Add(implementation);
                // Handlers are invoked with a null sender because this event is static.
                if (addedImplementation != null)
                    addedImplementation(null, new ImplementationEventArgs<T>(implementation));
            }
        }

        /// <summary>
        /// Uses double-checked locking. The initialized flag is set last, so readers never see the
        /// list before it is filled.
        /// </summary>
        private static void EnsureInitialized()
        {
            if (initialized)
            {
                return;
            }

            // Providers aren't instantiated until this method is called.

            lock (syncRoot)
            {
                if (initialized) return;
                implementations = new List<T>();
                

                // Load the default implementations
                
                foreach (T implementation in ProviderManager.GetAllImplementations<T>())
                {
                    AddImplementation(implementation); 
                }

                // The first implementation found becomes the default. If none are found, current
                // stays at its default value.
                if (implementations.Count > 0)
                    current = implementations[0];
                initialized = true;
            }
        }

        /// <summary>
        /// Gets or sets the implementation that is currently used.
        /// </summary>
        public static T Current
        {
            get
            {
                // Initialization is deferred until the first read while nothing has been selected.
                if (current == null) EnsureInitialized();
                return current;
            }
            set
            {
                // Assigning null is ignored and leaves the current selection unchanged. Any other
                // value is added to the list if it is new, without raising AddedImplementation.
                if (value != null)
                {
                    EnsureInitialized();
                    if (!implementations.Contains(value)) implementations.Add(value);
                    current = value;
                }
            }
        }

        /// <summary>
        /// Gets the first managed implementation, if any.
        /// </summary>
        public static T ManagedImplementation
        {
            get
            {
                EnsureInitialized();
                foreach (T implementation in implementations)
                {
                    // MSIL marks a managed implementation; any other platform value counts as
                    // native.
                    if (implementation.Platform == System.Reflection.ProcessorArchitecture.MSIL)
                        return implementation;
                }
                return default(T);
            }
        }

        /// <summary>
        /// Gets the first native implementation, if any.
        /// </summary>
        public static T NativeImplementation
        {
            get
            {
                EnsureInitialized();
                foreach (T implementation in implementations)
                {
                    if (implementation.Platform != System.Reflection.ProcessorArchitecture.MSIL)
                        return implementation;
                }
                return default(T);
            }
        }

        /// <summary>
        /// Gets whether any implementation is installed.
        /// </summary>
        public static bool IsImplemented
        {
            get
            {
                EnsureInitialized();
                return implementations.Count > 0;
            }
        }

        /// <summary>
        /// Gets whether a native implementation is installed.
        /// </summary>
        public static bool HasNativeImplementation
        {
            get { return NativeImplementation != null; }
        }

        /// <summary>
        /// Switches the implementation to the first managed implementation.
        /// </summary>
        public static void UseManaged()
        {
            // If there is no managed implementation, current becomes the default value.
            current = ManagedImplementation;
        }

        /// <summary>
        /// Switches the implementation to the first native implementation.
        /// If no native implementation is available and no implementation is selected,
        /// switches to the first managed implementation.
        /// </summary>
        public static void UseNative()
        {
            // An existing selection is kept when there is no native implementation.
            if (NativeImplementation != null) current = NativeImplementation;
            else if (current == null) current = ManagedImplementation;
        }
    }
}
