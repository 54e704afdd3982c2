/*
 * Checks the equality operators and copying of three value types: a one-based int array, a node
 * holding two pointers, and an element with a name, a number and a next pointer. Each test copies
 * a value, expects == and != to agree, and then changes one field at a time, which must make the
 * values differ. The class is unsafe because the tests take addresses of locals.
 */
using Program1;
using qq;
using Xunit;

public unsafe class ValueTypeTests
{
  [Fact]
  public void T1_OneBasedIntArrayRunsFromOneToTenAndClonesIndependently()
  {
    var a = new OneBasedIntArray();
    for (int i = 1; i <= 10; i++) a[i] = i * i;
    // Index 1 lands in slot 0 of the underlying array, so a[1] = 1 * 1 shows up as
    // NullBasedArray[0] == 1.
    Assert.Equal(1, a.NullBasedArray[0]);
    Assert.Equal(100, a[10]);
    Assert.Throws<System.IndexOutOfRangeException>(() => a[0]);
    Assert.Throws<System.IndexOutOfRangeException>(() => a[11] = 1);
    OneBasedIntArray b = a.Clone();
    Assert.True(a == b);
    Assert.False(a != b);
    // Changing the clone must leave a unchanged, so Clone copies the storage rather than sharing
    // it.
    b[10] = 0;
    Assert.Equal(100, a[10]);
    Assert.True(a != b);
    Assert.False(a == b);
  }

  [Fact]
  public void T1_TNodeComparesDataAndLinkAddresses()
  {
    TNode left = new TNode(), right = new TNode();
    TNode a = new TNode { data = 1, next = &left, prev = &right };
    TNode b = a;
    Assert.True(a == b);
    Assert.False(a != b);
    // copyOfLeft has the same content as left but another address, so the second case differs only
    // in where next points.
    TNode copyOfLeft = left;
    foreach (TNode c in new[] { new TNode { data = 2, next = &left, prev = &right }, new TNode { data = 1, next = &copyOfLeft, prev = &right }, new TNode { data = 1, next = &left, prev = &left } })
    {
      Assert.False(a == c);
      Assert.True(a != c);
    }
  }

  [Fact]
  public void T1_TypeElementComparesNameNumberAndNextAddress()
  {
    TypeElement n = new TypeElement();
    TypeElement a = new TypeElement { Fam = "Ivanov", Tab = 7, Next = &n };
    TypeElement b = a;
    Assert.True(a == b);
    Assert.False(a != b);
    foreach (TypeElement c in new[] { new TypeElement { Fam = "Petrov", Tab = 7, Next = &n }, new TypeElement { Fam = "Ivanov", Tab = 8, Next = &n }, new TypeElement { Fam = "Ivanov", Tab = 7 } })
    {
      Assert.False(a == c);
      Assert.True(a != c);
    }
    // After EnsureFam, a default-constructed element must equal one built with Fam set to the
    // empty string.
    var e = new TypeElement();
    e.EnsureFam();
    Assert.True(e == new TypeElement { Fam = "" });
  }
}
