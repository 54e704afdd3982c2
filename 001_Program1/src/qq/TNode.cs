/*
 * Node of a doubly linked list holding an int and raw pointers to its neighbours; equality
 * compares the value and both pointer addresses.
 */
namespace qq
{
    public struct TNode
    {

        public int data;
        public unsafe TNode* next;
        public unsafe TNode* prev;

        public void Init()
        {
        }

        public void f()
        {
        }

        public TNode()
        {
            Init();
        }

        //Операция сравнения по равенству
        public static unsafe bool operator ==(TNode a, TNode b)
        {
            // Pointers are compared by address, so nodes linking to different but identical
            // neighbours are unequal.
            if (!(a.data == b.data)) return false;
            if (!(a.next == b.next)) return false;
            if (!(a.prev == b.prev)) return false;
            return true;
        }

        //Операция сравнения на неравенство
        public static unsafe bool operator !=(TNode a, TNode b)
        {
            // Returns true at the first differing field, the exact negation of ==.
            if (!(a.data == b.data)) return true;
            if (!(a.next == b.next)) return true;
            if (!(a.prev == b.prev)) return true;
            return false;
        }
    }

}
