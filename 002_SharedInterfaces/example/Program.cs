using System;
using SharedInterfaces;

namespace PlugInExample
{
    /// <summary>
    /// A plug-in as a host finds it: marked with PlugIn, and handed an IMessage to report through.
    /// </summary>
    [PlugIn("Say Hello")]
    public class HelloPlugIn
    {
        public HelloPlugIn(IMessage host)
        {
            host.StatusMessage("Hello from the plug-in");
        }
    }

    /// <summary>
    /// The host's part: finds each class marked with PlugIn, shows its menu text, and hands it an
    /// IMessage whose StatusMessage prints the text that the plug-in sends.
    /// </summary>
    class Host : IMessage
    {
        public void StatusMessage(string msg)
        {
            Console.WriteLine("Status: " + msg);
        }

        static void Main()
        {
            foreach (Type type in typeof(Host).Assembly.GetTypes())
            {
                var plugIn = (PlugInAttribute)Attribute.GetCustomAttribute(type, typeof(PlugInAttribute));
                if (plugIn == null)
                    continue;
                Console.WriteLine("Menu: " + plugIn.MenuText);
                Activator.CreateInstance(type, new Host());
            }
        }
    }
}
