using System;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// What the account-check service said, turned into what the start
    /// screen shows: whether to go on, and if not, why and what to do.
    /// </summary>
    public sealed class SignInCheck
    {
        /// <summary>The service's codes, as they come back.</summary>
        public const int Compute = 2;     // the subscription is checked next
        public const int WrongPassword = -1;
        public const int OutOfHours = -9;
        public const int JobLimit = -111;
        public const int Unresolved = -999;
        public const int NoAnswer = -101;
        public const int Locked = -429;

        /// <summary>Where users are sent for help.</summary>
        private const string Support = "support@vendor.example";

        /// <summary>May start. <see cref="Offline"/> says an answer was
        /// waived rather than given.</summary>
        public bool Allowed { get; private set; }

        /// <summary>
        /// True only when start-up proceeded without an answer under the offline allowance.
        /// </summary>
        public bool Offline { get; private set; }

        /// <summary>Why not, when <see cref="Allowed"/> is false.</summary>
        public SignInProblem Problem { get; private set; }

        /// <summary>The password itself was rejected, so its box starts
        /// empty.</summary>
        public bool RetypePassword { get; private set; }

        /// <summary>What the screen says about the refusal, and what to do
        /// about it.</summary>
        public string Heading { get; private set; }

        public string Detail { get; private set; }

        private SignInCheck() { }

        /// <summary>True for the answer after which the subscription has to
        /// be checked too.</summary>
        public static bool NeedsSubscription(int auth)
        {
            return auth == Compute;
        }

        /// <summary>
        /// Nothing typed at all.
        /// </summary>
        public static SignInCheck Empty()
        {
            return refused(SignInProblem.Account,
                "Enter your user name and password",
                "Both are needed to sign in.");
        }

        /// <summary>
        /// The answer to the check made just now, on a user name and password
        /// somebody typed.
        /// </summary>
        public static SignInCheck Typed(int auth, string subscriber)
        {
            // Typed sign-ins get no offline allowance: an unreachable service always refuses.
            switch (auth)
            {
                case Unresolved:
                    return unreachable();

                case OutOfHours:
                    return refused(SignInProblem.Account,
                        "Your organization has used all its simulation hours",
                        "To add hours, email " + Support + ".");

                case JobLimit:
                    return refused(SignInProblem.Account,
                        "Your organization has as many jobs running as its plan allows",
                        "Sign in again once one of them finishes, or email "
                        + Support + " to raise the limit.");

                case Locked:
                    return refused(SignInProblem.Account,
                        "Too many sign-in attempts",
                        "Wait 15 minutes, then try again.");

                case WrongPassword:
                    return wrongPassword();

                case Compute:
                    return subscription(subscriber);

                default:
                    // Any other non-negative code means the account exists but may not run
                    // simulations; negative codes not listed are reported as no answer, with the
                    // code shown.
                    if (auth >= 0)
                        return refused(SignInProblem.Account,
                            "This account can't run simulations",
                            "To change its access, email " + Support + ".");
                    return noAnswer(auth);
            }
        }

        /// <summary>
        /// The answer to the background re-check made at start-up with the
        /// saved account. <paramref name="offlineOpensUsed"/> says how many
        /// times PelneRen has opened without reaching the facility, so an
        /// unanswered check still opens it while that stays under
        /// <paramref name="offlineOpensAllowed"/>.
        /// </summary>
        public static SignInCheck Saved(int auth, string subscriber,
            int offlineOpensUsed, int offlineOpensAllowed)
        {
            switch (auth)
            {
                case Unresolved:
                    // Offline opens are allowed only while the used count is strictly below the
                    // allowance; with an allowance of 3, the fourth unanswered start is refused.
                    if (offlineOpensUsed < offlineOpensAllowed)
                        return new SignInCheck { Allowed = true, Offline = true };

                    return refused(SignInProblem.Connection,
                        "Connect to the internet to keep using PelneRen",
                        "PelneRen has opened " + offlineOpensAllowed
                        + " times without reaching the simulation facility. "
                        + "Once it can check your account, it opens offline again.");

                case WrongPassword:
                    // The saved password is no longer accepted.
                    return wrongPassword();

                case Compute:
                    return subscription(subscriber);

                // Any other code on the saved account lets the user in, unlike a typed sign-in,
                // which refuses unknown codes.
                default:
                    return allowed();
            }
        }

        /// <summary>
        /// The subscription reply. The part before an underscore is the code;
        /// anything after it is detail and is ignored.
        /// </summary>
        private static SignInCheck subscription(string reply)
        {
            // A null reply is treated as empty, which matches no code and falls through to "no
            // subscription".
            string code = (reply ?? string.Empty).Trim();
            int sep = code.IndexOf('_');
            // For example "301_expired" is read as "301".
            if (sep >= 0) code = code.Substring(0, sep);

            switch (code)
            {
                case "300":
                    return allowed();

                case "301":
                    return refused(SignInProblem.Account,
                        "Your PelneRen subscription has ended",
                        "To renew it, email " + Support + ".");

                case "-999":
                    return unreachable();

                case "-101":
                    // The subscription's own no-answer code is reported with the sign-in constant,
                    // which has the same value.
                    return noAnswer(NoAnswer);

                default:
                    return refused(SignInProblem.Account,
                        "This account has no PelneRen subscription",
                        "To set one up, email " + Support + ".");
            }
        }

        private static SignInCheck wrongPassword()
        {
            SignInCheck check = refused(SignInProblem.Account,
                "That user name and password don't match",
                "Check both and try again. To reset your password, email "
                + Support + ".");
            // Only this refusal clears the password box; every other one keeps what was typed.
            check.RetypePassword = true;
            return check;
        }

        private static SignInCheck unreachable()
        {
            return refused(SignInProblem.Connection,
                "Can't reach the simulation facility",
                "Check your internet connection and try again.");
        }

        private static SignInCheck noAnswer(int code)
        {
            return refused(SignInProblem.Connection,
                "The simulation facility didn't answer",
                "Try again in a few minutes. If it keeps happening, email "
                + Support + " and mention code " + code + ".");
        }

        private static SignInCheck allowed()
        {
            return new SignInCheck { Allowed = true };
        }

        private static SignInCheck refused(SignInProblem problem, string heading, string detail)
        {
            // Allowed stays false, so every refusal blocks starting.
            return new SignInCheck { Problem = problem, Heading = heading, Detail = detail };
        }
    }
}
