/*
 * Reads name, birth date and course for three students from the console into a fixed three-element
 * array, then prints the records back in the same order. Main must call InitializeConsole before
 * any console I/O and EnsureStudents before RunSurvey, because RunSurvey writes through the static
 * students field without checking it. Both loops in RunSurvey share the static CurrentIndex as a
 * 1-based counter.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using __RedirectIOMode;
using PABCSystem;
using PABCExtensions;


namespace StudentAnketa
{
  public struct anketa
  {
    public string fio;
    public string birth;
    public int kurs;
    /// <summary>
    /// Replaces null strings with empty ones, so comparisons and printing see empty text rather
    /// than null.
    /// </summary>
    public void Normalize(){
      fio = fio ?? "";
      birth = birth ?? "";
    }
    
    public void Reserved()
    {
    }
    
    public anketa()
    {
      Normalize();
    }
    
    /// <summary>
    /// Two records are equal only when all three fields match; string comparison here is by value.
    /// </summary>
    public static bool operator ==(anketa a, anketa b)
    {
      if (a.fio != b.fio) return false;
      if (a.birth != b.birth) return false;
      if (a.kurs != b.kurs) return false;
      return true;
    }
    
    public static bool operator !=(anketa a, anketa b)
    {
      if (a.fio != b.fio) return true;
      if (a.birth != b.birth) return true;
      if (a.kurs != b.kurs) return true;
      return false;
    }
    
  }
  
  [SourceMarker]
  public partial class StudentAnketa
  {
    public static StudentList students;
    /// <summary>
    /// 1-based position of the current student; it holds 3 after RunSurvey finishes.
    /// </summary>
    public static int CurrentIndex;
    public static bool IsInitialized;
    public static void Reserve()
    {
    }
    public static void Main()
    {
      InitializeConsole();
      EnsureStudents();
      RunSurvey();
    }
    public static void RunSurvey(){
      int n;
      n = 3;
      CurrentIndex = 1;
      // Acts like a do-while over 1..n: with n = 3 the body runs for 1, 2 and 3, then breaks on 3
      // instead of incrementing. CurrentIndex - 1 converts to the 0-based array slot.
      if (CurrentIndex <= n)
        for(;;)
      {
        PABCSystem.PABCSystem.Writeln("Введите Ф.И.О. студента " , CurrentIndex , ":");
        // Read fills the array element through a ref, so the value lands directly in the shared
        // list.
        PABCSystem.PABCSystem.Read(ref students.NullBasedArray[CurrentIndex - 1].fio);
        PABCSystem.PABCSystem.Readln();
        PABCSystem.PABCSystem.Writeln("Введите дату рождения студента " , CurrentIndex , " (дд.мм.гггг):");
        PABCSystem.PABCSystem.Read(ref students.NullBasedArray[CurrentIndex - 1].birth);
        PABCSystem.PABCSystem.Readln();
        PABCSystem.PABCSystem.Writeln("Введите курс студента " , CurrentIndex , " (1..5):");
        PABCSystem.PABCSystem.Read(ref students.NullBasedArray[CurrentIndex - 1].kurs);
        PABCSystem.PABCSystem.Readln();
        if (CurrentIndex < n)
        {
          CurrentIndex++;
        }
        else
        {
          break;
        }
      }
      PABCSystem.PABCSystem.Writeln("Анкетные данные студентов:");
      n = 3;
      CurrentIndex = 1;
      if (CurrentIndex <= n)
        for(;;)
      {
        PABCSystem.PABCSystem.Writeln("Студент " , CurrentIndex , ":");
        PABCSystem.PABCSystem.Writeln("Ф.И.О.: ", students.NullBasedArray[CurrentIndex - 1].fio);
        PABCSystem.PABCSystem.Writeln("Дата рождения: ", students.NullBasedArray[CurrentIndex - 1].birth);
        PABCSystem.PABCSystem.Writeln("Курс: ", students.NullBasedArray[CurrentIndex - 1].kurs);
        PABCSystem.PABCSystem.Writeln("-----------------------");
        if (CurrentIndex < n)
        {
          CurrentIndex++;
        }
        else
        {
          break;
        }
      }
    }
    
    /// <summary>
    /// The flag is set before the module init calls, so any later call skips the whole block and
    /// the config keys are added only once.
    /// </summary>
    public static void InitializeConsole()
    {
      if (!IsInitialized)
      {
        IsInitialized = true;
        PABCSystem.PABCSystem.__CONFIG__.Add("locale", "ru");
        PABCSystem.PABCSystem.__CONFIG__.Add("full_locale", "ru-RU");
        PABCSystem.PABCSystem.IsConsoleApplication = true;
        __RedirectIOMode.__RedirectIOMode.__InitModule__();
        PABCSystem.PABCSystem.__InitModule__();
        PABCExtensions.PABCExtensions.__InitModule__();
      }
    }
    
    public static void EnsureStudents()
    {
      // An existing list is kept; a new one is created only when the field is null.
      if (ReferenceEquals(students, null)) students = new StudentList();
    }
  }
  
  public sealed partial class StudentList: IEnumerable, IEnumerable<anketa>
  {
    public anketa[] NullBasedArray;
    public StudentList()
    {
      // Creating the array zero-fills each struct without running the anketa constructor, so the
      // loop normalizes every element explicitly.
      NullBasedArray = new anketa[3];
      for (int i =0; i < 3; i++)
      {
        NullBasedArray[i].Normalize();
      }
    }
    
    public StudentList Clone()
    {
      var result = new StudentList();
      // anketa is a struct, so Array.Copy copies each record by value and changes to the clone do
      // not reach this list.
      Array.Copy(NullBasedArray, result.NullBasedArray, 3);
      return result;
    }
    /// <summary>
    /// Maps a 1-based index to the array (1 gives element 0) and returns a reference so callers can
    /// change the record in place.
    /// </summary>
    internal ref anketa get_val(int param)
    {
      return ref this.NullBasedArray[param - 1];
    }
    internal void set_val(int left, anketa right)
    {
      this.NullBasedArray[left - 1] = right;
    }
    IEnumerator IEnumerable.GetEnumerator()
    {
      return NullBasedArray.GetEnumerator();
    }
    IEnumerator<anketa> IEnumerable<anketa>.GetEnumerator()
    {
      return ((IEnumerable<anketa>)NullBasedArray).GetEnumerator();
    }
    /// <summary>
    /// Compares the lists element by element in order, using the anketa operators, and stops at the
    /// first mismatch.
    /// </summary>
    public static bool operator ==(StudentList a, StudentList b)
    {
      for (int i = 0; i < 3; i++)
      {
        if (a.NullBasedArray[i] != b.NullBasedArray[i]) return false;
      }
      return true;
    }
    
    public static bool operator !=(StudentList a, StudentList b)
    {
      for (int i = 0; i < 3; i++)
      {
        if (a.NullBasedArray[i] != b.NullBasedArray[i]) return true;
      }
      return false;
    }
    
  }
  
}
