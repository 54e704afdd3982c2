/*
 * Checks the student survey two ways: once as a separate process fed three students on standard
 * input, and once in-process through Survey, which swaps Console input and output for strings. The
 * in-process tests also read the static students list. Because Survey changes the console and that
 * static list, which every test shares, parallel test runs are turned off for the assembly. The
 * last two tests check field-by-field equality of a record and the independent cloning of the
 * student list.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using StudentAnketa;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class StudentAnketaTests
{
  const string ThreeStudents = "Иванов Иван Иванович\n01.02.2003\n2\nPetrov Petr\n05.06.2001\n3\nSidorova Anna\n07.08.2000\n5\n";

  [Fact]
  public void S1_AsksForThreeStudentsThenPrintsTheirRecords()
  {
    // Starts the same runtime host that runs the tests, with the quoted assembly path as its
    // argument, so the survey runs with real standard streams.
    var psi = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, "\"" + typeof(anketa).Assembly.Location + "\"")
    {
      UseShellExecute = false,
      RedirectStandardInput = true,
      RedirectStandardOutput = true,
      StandardOutputEncoding = Encoding.UTF8,
    };
    using (Process p = Process.Start(psi))
    {
      // The Cyrillic input goes to the base stream as UTF-8 with no byte-order mark; closing stdin
      // then marks the end of the input after the third student.
      byte[] input = new UTF8Encoding(false).GetBytes(ThreeStudents);
      p.StandardInput.BaseStream.Write(input, 0, input.Length);
      p.StandardInput.Close();
      // All output is read before waiting, so the child cannot block on a full pipe while the test
      // waits for it to exit.
      string output = p.StandardOutput.ReadToEnd();
      Assert.True(p.WaitForExit(30000));
      Assert.Equal(0, p.ExitCode);
      Assert.Contains("Введите Ф.И.О. студента 1:", output);
      Assert.Contains("Введите курс студента 3 (1..5):", output);
      Assert.Contains("Студент 1:\nФ.И.О.: Иванов Иван Иванович\nДата рождения: 01.02.2003\nКурс: 2\n-----------------------\n", output);
      Assert.Contains("Студент 3:\nФ.И.О.: Sidorova Anna\nДата рождения: 07.08.2000\nКурс: 5\n-----------------------\n", output);
    }
  }

  static string Survey(string input)
  {
    StudentAnketa.StudentAnketa.InitializeConsole();
    // students is set to null before EnsureStudents, so each survey starts without the previous
    // call's list.
    StudentAnketa.StudentAnketa.students = null;
    StudentAnketa.StudentAnketa.EnsureStudents();
    var output = new StringWriter();
    Console.SetIn(new StringReader(input));
    Console.SetOut(output);
    try
    {
      StudentAnketa.StudentAnketa.RunSurvey();
    }
    finally
    {
      // The finally block puts readers back on the real standard streams even when RunSurvey
      // throws, as in the FormatException test. AutoFlush makes later writes appear at once.
      Console.SetIn(new StreamReader(Console.OpenStandardInput()));
      Console.SetOut(new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true });
    }
    return output.ToString();
  }

  [Fact]
  public void NamesAreWholeLinesAndTheCourseLineIsReadUpToTheNumber()
  {
    // Traced: the first name keeps its spaces, and " 4 and more" gives course 4, ignoring the rest
    // of the line. For B the empty line is skipped and "  1" gives 1, and C's birth date is kept
    // as typed.
    Survey("  Петров  Пётр \n1.1.2000\n 4 and more\nB\n2.2.2002\n\n  1\nC\n3.3.2003\n5\n");
    anketa[] s = StudentAnketa.StudentAnketa.students.NullBasedArray;
    Assert.Equal("  Петров  Пётр ", s[0].fio);
    Assert.Equal(4, s[0].kurs);
    Assert.Equal("B", s[1].fio);
    Assert.Equal(1, s[1].kurs);
    Assert.Equal("C", s[2].fio);
    Assert.Equal("3.3.2003", s[2].birth);
  }

  [Fact]
  public void ACourseThatIsNoNumberStopsTheSurvey()
  {
    // "third" is no number, so the FormatException from reading the course reaches the caller.
    Assert.Throws<FormatException>(() => Survey("A\n1.1.2000\nthird\n"));
  }

  [Fact]
  public void T1_AnketaComparesFieldByField()
  {
    var a = new anketa { fio = "A", birth = "1.1.2000", kurs = 2 };
    var b = a;
    Assert.True(a == b);
    Assert.False(a != b);
    foreach (anketa c in new[] { new anketa { fio = "B", birth = a.birth, kurs = 2 }, new anketa { fio = "A", birth = "2.2.2000", kurs = 2 }, new anketa { fio = "A", birth = a.birth, kurs = 3 } })
    {
      Assert.False(a == c);
      Assert.True(a != c);
    }
    // A constructed record must differ from the default value, and its name starts as the empty
    // string.
    Assert.True(new anketa() != default(anketa));
    Assert.Equal("", new anketa().fio);
  }

  [Fact]
  public void T1_StudentListComparesRecordsInOrderAndClonesIndependently()
  {
    var list = new StudentList();
    // Only slot 1 is set. Changing kurs in the clone must not reach list, so records are copied,
    // not shared.
    list.NullBasedArray[1] = new anketa { fio = "B", birth = "", kurs = 1 };
    StudentList copy = list.Clone();
    Assert.True(copy == list);
    Assert.False(copy != list);
    copy.NullBasedArray[1].kurs = 2;
    Assert.Equal(1, list.NullBasedArray[1].kurs);
    Assert.True(copy != list);
    Assert.False(copy == list);
    // Two new lists compare equal, so equality looks at contents, not at instances.
    Assert.True(new StudentList() == new StudentList());
  }
}
