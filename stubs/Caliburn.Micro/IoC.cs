// Stands in for Caliburn.Micro's IoC: the static service locator that the bootstrapper points at its
// container. The three hooks are kept in the served Caliburn.Micro.Core's IoC, so code compiled
// against that package resolves from the same container.
extern alias CaliburnCore;
using System;
using System.Collections.Generic;
using System.Linq;
using CoreIoC = CaliburnCore::Caliburn.Micro.IoC;

namespace Caliburn.Micro
{
    public static class IoC
    {
        public static Func<Type, string, object> GetInstance
        {
            get { return CoreIoC.GetInstance; }
            set { CoreIoC.GetInstance = value; }
        }

        public static Func<Type, IEnumerable<object>> GetAllInstances
        {
            get { return CoreIoC.GetAllInstances; }
            set { CoreIoC.GetAllInstances = value; }
        }

        public static Action<object> BuildUp
        {
            get { return CoreIoC.BuildUp; }
            set { CoreIoC.BuildUp = value; }
        }

        public static T Get<T>(string key = null)
        {
            return (T)GetInstance(typeof(T), key);
        }

        public static IEnumerable<T> GetAll<T>()
        {
            return GetAllInstances(typeof(T)).Cast<T>();
        }
    }
}
