// Stands in for LogoFX's ElementStateOperations: a store of named element states that is read from and
// written to a stream. Each state is a dictionary; its values are kept with DataContractSerializer
// under their own type (the manager's runtime settings in nmsmm.props, 004 PelveTroBootstrapper).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml.Linq;

namespace LogoFX.Infra.MarkupExtensions
{
    public static class ElementStateOperations
    {
        private static readonly Dictionary<string, Dictionary<string, object>> States = new Dictionary<string, Dictionary<string, object>>();

        /// <summary>Reads the states that Save wrote; an empty stream holds none.</summary>
        public static void Load(Stream stream)
        {
            States.Clear();
            if (stream.Length == 0)
                return;
            var document = XDocument.Load(stream);
            foreach (var state in document.Root.Elements("State"))
            {
                var values = new Dictionary<string, object>();
                foreach (var item in state.Elements("Item"))
                {
                    var serializer = new DataContractSerializer(Type.GetType((string)item.Attribute("Type"), true));
                    using (var reader = item.Elements().First().CreateReader())
                        values[(string)item.Attribute("Key")] = serializer.ReadObject(reader);
                }
                States[(string)state.Attribute("Key")] = values;
            }
        }

        /// <summary>Copies the state stored under key into target (a dictionary); KeyNotFoundException when none was stored.</summary>
        public static void Load(string key, object target)
        {
            var values = States[key];
            var dictionary = (IDictionary)target;
            foreach (var pair in values)
                dictionary[pair.Key] = pair.Value;
        }

        /// <summary>Keeps the entries of source (a dictionary) as the state under key.</summary>
        public static void Store(string key, object source)
        {
            var values = new Dictionary<string, object>();
            foreach (DictionaryEntry entry in (IDictionary)source)
            {
                if (entry.Value != null)
                    values[Convert.ToString(entry.Key)] = entry.Value;
            }
            States[key] = values;
        }

        /// <summary>Writes every stored state to the stream.</summary>
        public static void Save(Stream stream)
        {
            var root = new XElement("States");
            foreach (var state in States)
            {
                var element = new XElement("State", new XAttribute("Key", state.Key));
                foreach (var pair in state.Value)
                {
                    var type = pair.Value.GetType();
                    var content = new XDocument();
                    using (var writer = content.CreateWriter())
                        new DataContractSerializer(type).WriteObject(writer, pair.Value);
                    element.Add(new XElement("Item", new XAttribute("Key", pair.Key),
                        new XAttribute("Type", type.AssemblyQualifiedName), content.Root));
                }
                root.Add(element);
            }
            new XDocument(root).Save(stream);
        }
    }
}
