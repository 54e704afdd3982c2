/*
 * A linked node value type holding a string, an integer and a raw pointer to the next node,
 * compared field by field.
 */
namespace Program1
{
    public struct TypeElement
    {
        public string Fam;
        public int Tab;
        public unsafe TypeElement* Next;

        public void EnsureFam()
        {
            // Null becomes the empty string, so later string comparisons never see null.
            if (string.IsNullOrEmpty(Fam))
                Fam = "";
        }

        public void Refresh()
        {
        }

        public static unsafe bool operator ==(TypeElement a, TypeElement b)
        {
            if (a.Fam != b.Fam) return false;
            if (a.Tab != b.Tab) return false;
            // Pointers compare by address, so nodes linking to distinct but equal nodes are
            // unequal.
            if (a.Next != b.Next) return false;
            return true;
        }

        public static unsafe bool operator !=(TypeElement a, TypeElement b)
        {
            // This is the exact negation of ==, returning true at the first field that differs.
            if (a.Fam != b.Fam) return true;
            if (a.Tab != b.Tab) return true;
            if (a.Next != b.Next) return true;
            return false;
        }
    }
}
