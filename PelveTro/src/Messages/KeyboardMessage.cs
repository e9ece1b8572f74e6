using System;
using System.Collections.Generic;

namespace PelveTro.Messages
{
    /// <summary>What a keyboard message asks of the on-screen keyboard.</summary>
    public enum KeyboardMessageAction
    {
        EnableKeyboard,
        DisableKeyboard
    }

    /// <summary>Tells the on-screen keyboard to turn on or off (the CPE-direct configuration dialog sends it).</summary>
    public class KeyboardMessage
    {
        public KeyboardMessageAction KeyboardMessageAction { get; set; }
    }

    /// <summary>Delivers a message to every handler registered for its type.</summary>
    public class Messenger
    {
        private static readonly Messenger DefaultInstance = new Messenger();
        private readonly Dictionary<Type, List<Action<object>>> _handlers = new Dictionary<Type, List<Action<object>>>();

        public static Messenger Default
        {
            get { return DefaultInstance; }
        }

        public void Register<T>(Action<T> handler)
        {
            List<Action<object>> list;
            if (!_handlers.TryGetValue(typeof(T), out list))
                _handlers[typeof(T)] = list = new List<Action<object>>();
            list.Add(m => handler((T)m));
        }

        public void Send<T>(T message)
        {
            List<Action<object>> list;
            if (_handlers.TryGetValue(typeof(T), out list))
                foreach (var handler in list.ToArray())
                    handler(message);
        }
    }
}
