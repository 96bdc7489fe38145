/*
 * Generic base for WPF weak event managers that gives each concrete TManager one instance, created
 * on first use and registered with WeakEventManager under its own type. The static AddListener and
 * RemoveListener forward to that instance. WeakEventManager calls the object-typed StartListening
 * and StopListening, which this class casts and hands to the typed abstract overloads that
 * subclasses implement.
 */
using System;

using System.Windows;

namespace Telbebex.Framework.Translation.WeakEvents
{
    /// <summary>
    /// The self-referencing constraint lets CurrentManager return the concrete subclass and create
    /// it through its parameterless constructor.
    /// </summary>
    public abstract class WeakEventManagerBase<TManager, TEventSource> : WeakEventManager
        where TManager : WeakEventManagerBase<TManager, TEventSource>, new()
        where TEventSource : class
    {
        #region Public Methods

        public static void AddListener(TEventSource source, IWeakEventListener listener)
        {
            CurrentManager.ProtectedAddListener(source, listener);
        }

        public static void RemoveListener(TEventSource source, IWeakEventListener listener)
        {
            CurrentManager.ProtectedRemoveListener(source, listener);
        }

        #endregion //Public Methods

        #region Protected Methods

        /// <summary>
        ///     Add a listener to the given source.
        /// </summary>
        protected abstract void StartListening(TEventSource source);

        /// <summary>
        ///     Remove a listener to the given source.
        /// </summary>
        protected abstract void StopListening(TEventSource source);

        protected WeakEventManagerBase()
        {
        }

        /// <summary>
        /// Sealed so that subclasses cannot bypass the cast; a source that is not a TEventSource
        /// throws InvalidCastException here.
        /// </summary>
        protected sealed override void StartListening(object source)
        {
            // Call type-specific StartListening
            StartListening((TEventSource)source);
        }

        protected sealed override void StopListening(object source)
        {
            // Call type-specific StopListening
            StopListening((TEventSource)source);
        }

        protected static TManager CurrentManager
        {
            get
            {
                Type managerType = typeof(TManager);
                // The registration is keyed by the concrete type, so each TManager subclass keeps
                // its own instance.
                TManager manager = (TManager)GetCurrentManager(managerType);

                // at first use, create and register a new manager
                if (manager == null)
                {
                    manager = new TManager();
                    SetCurrentManager(managerType, manager);
                }

                return manager;
            }
        }

        #endregion //Protected Methods
    }
}
