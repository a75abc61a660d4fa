/*
 * Calls the loader's non-public static Main through reflection and checks the exit code it returns
 * for each set of arguments.
 */
using System.Reflection;
using Xunit;

namespace StandardPartsDBLoader.Tests
{
   public class ProgramTests
   {
      private static int Run(params string[] args)
      {
         MethodInfo main = typeof(Program).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static);
         // An exception thrown by Main arrives wrapped in TargetInvocationException, so a crash
         // fails the test instead of yielding a code.
         return (int)main.Invoke(null, new object[] { args });
      }

      [Fact]
      public void EmptyEndsAtTheRefusedLicence()
      {
         Assert.Equal(-100, Run("empty"));
      }

      /// <summary>
      /// Every case with three arguments that passes its checks, mixed-case category included, ends
      /// at -100 once the licence is refused.
      /// </summary>
      [Theory]
      [InlineData(-1, new[] { "foo" })]
      [InlineData(-1, new[] { "load", "db1" })]
      [InlineData(-1, new[] { "2", "MACHINERY", "ISO", "extra" })]
      [InlineData(-1, new string[0])]
      [InlineData(-2, new[] { "x", "MACHINERY", "ISO" })]
      [InlineData(-3, new[] { "15", "MACHINERY", "ISO" })]
      [InlineData(-4, new[] { "2", "HVAC", "ISO" })]
      [InlineData(-5, new[] { "2", "piping", ",," })]
      [InlineData(-1000, new[] { "2", "MACHINERY", "NOSUCHNORM" })]
      [InlineData(-100, new[] { "2", "Machinery", "ISO,DIN" })]
      public void ArgumentsGiveTheirExitCodes(int expected, string[] args)
      {
         Assert.Equal(expected, Run(args));
      }
   }
}
