 /*
  * Implements a binary min-heap in a fixed-size array, with a dictionary from each item to its
  * current slot so that Contains and DecreaseKey need no search. Every swap updates both the array
  * and the dictionary, which keeps them in step. Insert and DecreaseKey restore heap order by
  * sifting up, and DeleteMin by moving the last item to the root and sifting down. Capacity is
  * fixed at construction, and each item can be queued only once at a time.
  */
 using System;
using System.Collections.Generic;
using System.Linq;

namespace SSSPSolver
{
    public class FixedLengthPriorityQueue<PrioType, ItemType> where PrioType : IComparable
    {
        /// <summary>
        /// Slots 0 to queueLength-1 hold the heap. The children of slot i are 2i+1 and 2i+2, and
        /// its parent is (i+1)/2−1; e.g. slot 4 has parent 1.
        /// </summary>
        private KeyValuePair<PrioType, ItemType>[] Items;
        private IDictionary<ItemType, int> IndexOf;

        private readonly int queueCapacity;
        private int queueLength;

        public FixedLengthPriorityQueue(int capacity)
        {
            Items = new KeyValuePair<PrioType, ItemType>[capacity];
            IndexOf = new Dictionary<ItemType, int>(capacity);

            queueCapacity = capacity;
            queueLength = 0;
        }

        public ItemType DeleteMin()
        {
            if (queueLength == 0)
            {
                throw new InvalidOperationException("cannot extract further elements from the queue, it is already empty.");
            }

            ItemType minElement = Items[0].Value;

            int prevLength = queueLength - 1;

            // Moving the last item to the root keeps the heap contiguous, and the swap also
            // updates the minimum's index before it is dropped. With one element, slot 0 is
            // swapped with itself.
            SwapItems(0, prevLength);

            IndexOf.Remove(minElement);
            
            // Resetting the freed slot to default removes the array's reference to the extracted
            // item.
            Items[prevLength] = default(KeyValuePair<PrioType, ItemType>); //remove last item
            queueLength--;

            SiftDown(0);
            
            return minElement;
        }

        public void Insert(PrioType prio, ItemType item)
        {
            if (queueLength == queueCapacity)
            {
                throw new InvalidOperationException("cannot insert item; queue is full");
            }
            // Duplicates are refused because the dictionary records only one slot per item.
            if (IndexOf.ContainsKey(item))
            {
                throw new InvalidOperationException("cannot insert item; item already inside queue");
            }
            int index = queueLength;
            queueLength++;

            Items[index] = new KeyValuePair<PrioType, ItemType>(prio, item);
            IndexOf.Add(item, index);
            SiftUp(index);
        }

        public void DecreaseKey(PrioType newPriority, ItemType item)
        {
            if (!IndexOf.ContainsKey(item))
            {
                throw new InvalidOperationException("cannot decrease key of item; item is not inside queue");
            }

            int itemIdx = IndexOf[item];

            PrioType itemPriority = Items[itemIdx].Key;

            // A priority that is not strictly lower is ignored; a higher key would need a sift
            // down, which this method never performs.
            if (newPriority.CompareTo(itemPriority) < 0)
            {
                Items[itemIdx] = new KeyValuePair<PrioType, ItemType>(newPriority, item);

                SiftUp(itemIdx);
            }
        }

        public void ClearQueue()
        {
            IndexOf.Clear();

            int formerQueueLength = queueLength;
            queueLength = 0;

            for (int i = 0; i < formerQueueLength; i++)
            {
                Items[i] = default(KeyValuePair<PrioType, ItemType>); // remove item
            }
        }

        public int GetLength()
        {
            return queueLength;
        }

        public bool IsEmpty()
        {
            return queueLength == 0;
        }

        public bool Contains(ItemType item)
        {
            return IndexOf.ContainsKey(item);
        }

        /// <summary>
        /// Any index outside the filled part leaves the heap unchanged and returns false.
        /// </summary>
        private bool SwapItems(int firstItemIdx, int secondItemIdx)
        {
            if (firstItemIdx < 0 || firstItemIdx >= queueLength || secondItemIdx < 0 || secondItemIdx >= queueLength)
            {
                return false;
            }

            KeyValuePair<PrioType, ItemType> firstItem = Items[firstItemIdx];
            KeyValuePair<PrioType, ItemType> secondItem = Items[secondItemIdx];

            Items[firstItemIdx] = secondItem;
            IndexOf[secondItem.Value] = firstItemIdx;

            Items[secondItemIdx] = firstItem;
            IndexOf[firstItem.Value] = secondItemIdx;

            return true;
        }
        /// <summary>
        /// Returns the index of the child with the smaller key, preferring the left one on ties, or
        /// -1 for a leaf. When only a left child exists, GetRightChildIndex returns the left index,
        /// so the left child is chosen.
        /// </summary>
        private int SelectStrongestChild(int parentIdx)
        {
            int selectedChildIdx = -1;

            int leftChildIdx = GetLeftChildIndex(parentIdx);
            int rightChildIdx = GetRightChildIndex(parentIdx);

            // Slot 0 is never a child, so a value above 0 shows that the child exists.
            if (leftChildIdx > 0 && rightChildIdx > 0)
            {
                PrioType leftChildVal = Items[leftChildIdx].Key;
                PrioType rightChildVal = Items[rightChildIdx].Key;
                if (leftChildVal.CompareTo(rightChildVal) <= 0)
                {
                    selectedChildIdx = leftChildIdx;
                }
                else
                {
                    selectedChildIdx = rightChildIdx;
                }
            }
            else if (leftChildIdx > 0)
            {
                selectedChildIdx = leftChildIdx;
            }

            return selectedChildIdx;
        }

        private int GetParentIndex(int childIdx)
        {
            int parentIdx = -1;
            // The root and slots outside the heap have no parent and give -1.
            if (childIdx < queueLength && childIdx > 0)
            {
                // e.g. children 3 and 4 give 4/2−1 = 1 and 5/2−1 = 1 in integer division.
                parentIdx = (childIdx + 1) / 2 - 1;
            }

            return parentIdx;
        }

        private int GetLeftChildIndex(int parentIdx)
        {
            int leftChildIdx = -1;

            // e.g. parent 1 gives 2·2−1 = 3; the index is returned only if it is inside the heap.
            int tmpLeftIdx = (parentIdx + 1) * 2 - 1; // 2n + 1

            if (parentIdx >= 0 && tmpLeftIdx < queueLength)
            {
                leftChildIdx = tmpLeftIdx;
            }

            return leftChildIdx;
        }
        private int GetRightChildIndex(int parentIdx)
        {
            int rightChildIdx = GetLeftChildIndex(parentIdx);

            // Right stays equal to left when left is the last slot, and stays -1 when there is no
            // left child.
            if (rightChildIdx > 0 && rightChildIdx + 1 < queueLength)
            {
                rightChildIdx++;
            }

            return rightChildIdx;
        }

        private void SiftUp(int ItemIdx)
        {
            if (ItemIdx >= queueLength)
            {
                throw new ArgumentOutOfRangeException("ItemIdx = " + ItemIdx.ToString());
            }

            int childIdx = ItemIdx;
            int parentIdx = GetParentIndex(childIdx);

            // Walks all the way to the root, swapping wherever the child's key is smaller than its
            // parent's; the walk does not stop early.
            while (parentIdx >= 0)
            {
                PrioType childValue = Items[childIdx].Key;
                PrioType parentValue = Items[parentIdx].Key;
                if (childValue.CompareTo(parentValue) < 0)
                {
                    SwapItems(childIdx, parentIdx);
                }

                childIdx = parentIdx;
                parentIdx = GetParentIndex(childIdx);
            }
        }
        private void SiftDown(int ItemIdx)
        {
            if (ItemIdx < 0 && ItemIdx >= queueLength)
            {
                throw new ArgumentOutOfRangeException("ItemIdx" + ItemIdx.ToString());
            }
            int parentIdx = ItemIdx;
            int strongestChildIdx = SelectStrongestChild(parentIdx);
            while (strongestChildIdx >= 0)
            {
                PrioType parentValue = Items[parentIdx].Key;
                PrioType childValue = Items[strongestChildIdx].Key;
                // Equal keys are swapped too, and the walk continues down until it reaches a leaf.
                if (parentValue.CompareTo(childValue) >= 0)
                {
                    SwapItems(parentIdx, strongestChildIdx);
                }
                parentIdx = strongestChildIdx;
                strongestChildIdx = SelectStrongestChild(parentIdx);
            }
        }
    }
}
