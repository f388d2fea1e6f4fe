using System;
using Microsoft.Deployment.WindowsInstaller;

namespace EvneNo.Setup.CustomUI
{
    /// <summary>
    /// Follows the installer's progress messages and works out how far the install has come, from 0 to 1.
    /// The script generation phase counts for scriptPhaseWeight of the whole, the execution phase for the rest.
    /// </summary>
    public class InstallProgressCounter
    {
        private readonly double scriptPhaseWeight;
        private int total;
        private int completed;
        private int step;
        private bool moveForward = true;
        private bool enableActionData;
        private bool generatingScript;

        public InstallProgressCounter(double scriptPhaseWeight)
        {
            this.scriptPhaseWeight = scriptPhaseWeight;
        }

        public double Progress { get; private set; }

        public void ProcessMessage(InstallMessage messageType)
        {
            // each ActionData message moves by the step the last action info set
            if (messageType == InstallMessage.ActionData && this.enableActionData)
            {
                this.Move(this.step);
            }
        }

        public void ProcessProgressMessage(Record record)
        {
            switch (record.GetInteger(1))
            {
                case 0: // reset: 2 = total ticks, 3 = 0 forward / 1 backward, 4 = 1 while generating the script
                    this.total = record.GetInteger(2);
                    this.moveForward = record.GetInteger(3) == 0;
                    this.completed = this.moveForward ? 0 : this.total;
                    this.generatingScript = record.GetInteger(4) == 1;
                    this.enableActionData = false;
                    this.Move(0);
                    break;
                case 1: // action info: 2 = ticks per ActionData message, 3 = whether ActionData messages move
                    this.step = record.GetInteger(2);
                    this.enableActionData = record.GetInteger(3) != 0;
                    break;
                case 2: // ticks done
                    this.Move(record.GetInteger(2));
                    break;
                case 3: // ticks added to the total
                    this.total += record.GetInteger(2);
                    break;
            }
        }

        private void Move(int ticks)
        {
            this.completed += this.moveForward ? ticks : -ticks;
            double phase = this.total > 0 ? Math.Max(0.0, Math.Min(1.0, (double)this.completed / this.total)) : 0.0;
            this.Progress = this.generatingScript ? phase * this.scriptPhaseWeight
                : this.scriptPhaseWeight + phase * (1.0 - this.scriptPhaseWeight);
        }
    }
}
