/*
 * Controls the Windows service "EvneNo Server Service" from a single command-line argument. A
 * number is sent to the service as a custom command, a single letter starts, stops, pauses or
 * resumes it, and other input prints the usage text. Exceptions raised while handling the argument
 * are printed instead of ending the program with an error.
 */
using System;
using System.Linq;
using System.ServiceProcess;
using EvneNo;
using EvneNo.Server.Data.ServiceJobs;

namespace ConsoleApplication1
{
    class Program
    {
        static void PrintUsage()
        {
            Console.WriteLine("Command line parameter:");
            Console.WriteLine("0 - Stop processing");
            Console.WriteLine();

            Console.WriteLine("Enqueue a single job (values cannot be added together):");
            // Each pair's First is the number to type on the command line, and Second is the job
            // type, shown by name.
            foreach (Pair<int, JobTypes> pair in ServerServiceCommands.List)
            {
                Console.WriteLine("{0} - {1}", pair.First, EnumUtility.GetNameFromValue(pair.Second));
            }
            Console.WriteLine();

            Console.WriteLine("Service control:");
            Console.WriteLine("s - Start");
            Console.WriteLine("t - Stop");
            Console.WriteLine("p - Pause");
            Console.WriteLine("c - Continue");
        }

        static void Main(string[] args)
        {
            const string CONTROLLED_SERVICE_NAME = "EvneNo Server Service";
            ServiceController controller = new ServiceController(CONTROLLED_SERVICE_NAME);

            // Exactly one argument is required; none or several print the usage text.
            if (args.Length != 1)
            {
                PrintUsage();
                return;
            }

            try
            {
                string arg = args[0];
                if (string.IsNullOrEmpty(arg))
                {
                    PrintUsage();
                    return;
                }

                int commandId;
                if (Int32.TryParse(arg, out commandId))
                {
                    // The upper bound is the largest First in the list, so any value from 0 up to
                    // that maximum is accepted, whether or not it appears in the list.
                    if (commandId < 0 || commandId > ServerServiceCommands.List.Max(p => p.First))
                    {
                        PrintUsage();
                        return;
                    }

                    Console.WriteLine("Sending command...");
                    // Windows custom service commands use the range 128 to 255, so the id is
                    // offset by 128; for example, argument 3 sends command 131.
                    controller.ExecuteCommand(128 + commandId);
                    Console.WriteLine("Command sent.");
                }
                else if (args[0].Length == 1)
                {
                    // Lowercasing makes "S" and "s" select the same action.
                    char c = args[0].ToLower()[0];
                    switch (c)
                    {
                        case 'p':
                            // Each control call only sends the request, so the message after it
                            // prints without waiting for the service to reach the new state.
                            Console.WriteLine("Pausing...");
                            controller.Pause();
                            Console.WriteLine("Paused.");
                            break;
                        case 't':
                            Console.WriteLine("Stopping...");
                            controller.Stop();
                            Console.WriteLine("Stopped.");
                            break;
                        case 's':
                            Console.WriteLine("Starting...");
                            controller.Start();
                            Console.WriteLine("Started.");
                            break;
                        case 'c':
                            Console.WriteLine("Resuming...");
                            controller.Continue();
                            Console.WriteLine("Resumed.");
                            break;
                        default:
                            PrintUsage();
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // Prints the full exception text, including its stack trace.
                Console.WriteLine(ex.ToString());
            }
        }
    }
}
