/*
 * Turns stage-based progress into a bar value between a minimum and a maximum. The range is split
 * into equal slots and each slot into ticks; the position is the start of the current slot plus
 * the share of its ticks that are done. The Move and SetMessage calls update the indexes and
 * messages, then raise ProgressBarChange with the new value. SetSlotSize and SetNextTick only
 * adjust state and report nothing until the next raising call. Null message arguments keep the
 * previous text.
 */
using System;

namespace GardeFen.Managers
{
    public class ProgressManager
    {
        private readonly int numSlots;
        private readonly int numTicksPerSlot;
        private readonly int pbMin;
        private readonly int pbMax;

        private string pbTopMessage;
        private string pbBottomMessage;

        private int currentSlotIdx;
        private int currentTickIdx;
        /// <summary>
        /// Tick count of the current slot; every Move call resets it to numTicksPerSlot, so a
        /// SetSlotSize override lasts for one slot only.
        /// </summary>
        private int currentSlotSize;

        public event EventHandler<ProgressBarChangeEventArgs> ProgressBarChange;
        /// <summary>
        /// The handler is copied to a local before the null check, so an unsubscribe between the
        /// check and the call cannot cause a null invocation.
        /// </summary>
        protected virtual void OnProgressBarChange(ProgressBarChangeEventArgs e)
        {
            EventHandler<ProgressBarChangeEventArgs> handler = ProgressBarChange;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        public ProgressManager(int fromValue, int toValue, int nSlots, int nTicksPerSlot, string initTopMessage, string initBottomMessage)
        {
            pbMin = fromValue;
            pbMax = toValue;
            numSlots = nSlots;
            numTicksPerSlot = nTicksPerSlot;
            pbTopMessage = initTopMessage;
            pbBottomMessage = initBottomMessage;

            // Zero slot or tick counts are raised to 1 to avoid division by zero. currentSlotSize
            // below takes the raw argument, though, so with zero ticks per slot CurrentPosition
            // reports 0 until the first Move call.
            if (numSlots==0) numSlots = 1;
            if (numTicksPerSlot==0) numTicksPerSlot = 1;

            currentSlotIdx = 0;
            currentSlotSize = nTicksPerSlot;
        }
        /// <summary>
        /// Gives the current slot a different tick count and restarts its ticks at 0; no event is
        /// raised.
        /// </summary>
        public void SetSlotSize(int slotSize)
        {
            currentSlotSize = slotSize;
            currentTickIdx = 0;
        }
        public void MoveToFirstSlot(string topMessage, string bottomMessage)
        {
            currentSlotIdx = 0;
            currentSlotSize = numTicksPerSlot;
            currentTickIdx = 0;
            if (topMessage!=null)
                pbTopMessage = topMessage;
            if (bottomMessage != null)
                pbBottomMessage = bottomMessage;
            
            OnProgressBarChange(new ProgressBarChangeEventArgs(pbTopMessage, pbBottomMessage, pbMin));
        }

        /// <summary>
        /// Reports pbMax directly instead of computing it. The slot index is left at the end of the
        /// range, so any later tick call stays capped at pbMax.
        /// </summary>
        public void MoveToEnd(string topMessage, string bottomMessage)
        {
            currentSlotIdx = numSlots;
            currentSlotSize = numTicksPerSlot;
            currentTickIdx = numTicksPerSlot-1;
            if (topMessage != null)
                pbTopMessage = topMessage;
            if (bottomMessage != null)
                pbBottomMessage = bottomMessage;
            
            OnProgressBarChange(new ProgressBarChangeEventArgs(pbTopMessage, pbBottomMessage, pbMax));
        }


        public void MoveNextSlot(string topMessage, string bottomMessage)
        {
            currentSlotIdx++;
            currentSlotSize = numTicksPerSlot;
            currentTickIdx = 0;
            if (topMessage != null)
                pbTopMessage = topMessage;
            if (bottomMessage != null)
                pbBottomMessage = bottomMessage;
            
            OnProgressBarChange(new ProgressBarChangeEventArgs(pbTopMessage, pbBottomMessage, CurrentPosition()));
        }
        /// <summary>
        /// Ticks past the slot size are not stopped here; they spill into the next slot's share of
        /// the range, and only the pbMax cap in CurrentPosition bounds them.
        /// </summary>
        public void MoveNextTick(string topMessage, string bottomMessage)
        {
            currentTickIdx++;
            if (topMessage != null)
                pbTopMessage = topMessage;
            if (bottomMessage != null)
                pbBottomMessage = bottomMessage;
            
            OnProgressBarChange(new ProgressBarChangeEventArgs(pbTopMessage, pbBottomMessage, CurrentPosition()));
        }
        /// <summary>
        /// Clamps only from above, and against numTicksPerSlot rather than against a size set by
        /// SetSlotSize; no event is raised.
        /// </summary>
        public void SetNextTick(int tick)
        {
            if (tick>numTicksPerSlot)
                tick = numTicksPerSlot;
            currentTickIdx = tick;
        }
        public void SetMessage(string topMessage, string bottomMessage)
        {
            if (topMessage != null)
                pbTopMessage = topMessage;
            if (bottomMessage != null)
                pbBottomMessage = bottomMessage;
            
            OnProgressBarChange(new ProgressBarChangeEventArgs(pbTopMessage, pbBottomMessage, CurrentPosition()));
        }

        /// <summary>
        /// Example: range 0 to 100, 4 slots, slot index 1, slot size 10 and tick 5 give 25 per slot
        /// and a slot start of 25, plus 25 / 10 * 5 = 12.5, for 37.5. The result is capped at pbMax
        /// and rounded to two decimals.
        /// </summary>
        public double CurrentPosition()
        {
            if (numSlots == 0 || currentSlotSize==0)
                return 0;

            int valueRange = pbMax - pbMin;
            double valueRangePerSlot = (double)valueRange / numSlots;
            double startOfCurrentSlot = valueRangePerSlot * currentSlotIdx;
            double valueInCurrentSlot = ((valueRangePerSlot / currentSlotSize) * currentTickIdx);

            return Math.Round(Math.Min((double)pbMin + startOfCurrentSlot + valueInCurrentSlot, pbMax),2);
        }
    }

    public class ProgressBarChangeEventArgs : EventArgs
    {
        public string TopMessage { get; }
        public string BottomMessage { get; }
        public double ProgressValue { get; }

        public ProgressBarChangeEventArgs(string topMessage, string bottomMessage, double progressValue)
        {
            TopMessage = topMessage;
            BottomMessage = bottomMessage;
            ProgressValue = progressValue;
        }
    }
}
