/*
 * Builds an abstract syntax tree from a token stream for a small expression language, using the
 * antlr runtime's LL(k) parser base and AST factory. Parsing starts at expr and descends one
 * method per precedence level, from orExpr through multExpr, unaryExpr and postfixExpression, down
 * to primaryExpr, atom and parenArgs, each level calling the next tighter one for its operands.
 * Every rule leaves its finished subtree in the inherited returnAST field, and the caller reads it
 * right after the call, before the next rule call overwrites it. Binary levels build left-nested
 * trees with the operator token as root, and tree building is skipped while inputState.guessing is
 * above zero during primaryExpr's lookahead test.
 */
using antlr;
using Hashtable = System.Collections.Hashtable;
using Comparer = System.Collections.Comparer;
using GardeFen.ExpressionLanguage;

namespace GardeFen.ExpressionLanguage.ELRDBasic {
	/// <summary>
	/// The public constructors fix lookahead at one token; apart from primaryExpr's explicit
	/// lookahead test, every decision here inspects only LA(1).
	/// </summary>
	public 	class RDBasicParser : antlr.LLkParser
	{
		/// <summary>
		/// These numbers must equal those in RDBasicParserTokenTypes and the position of each name
		/// in tokenNames_; for example LNOT is 4, and tokenNames_[4] holds the NOT name.
		/// </summary>
		public const int EOF = 1;
		public const int NULL_TREE_LOOKAHEAD = 3;
		public const int LNOT = 4;
		public const int LOR = 5;
		public const int LAND = 6;
		public const int LXOR = 7;
		public const int EQUAL = 8;
		public const int NOT_EQUAL = 9;
		/// <summary>
		/// LTHAN through GE must stay consecutive (10 to 13), because relExpr tests them as one
		/// range rather than one by one.
		/// </summary>
		public const int LTHAN = 10;
		public const int GTHAN = 11;
		public const int LE = 12;
		/// <summary>
		/// No rule here matches UNARY_PLUS, UNARY_MINUS or INDEX_OP from input; they exist only to
		/// relabel nodes with setType in unaryExpr and postfixExpression.
		/// </summary>
		public const int GE = 13;
		public const int REFROOT = 14;
		public const int REFSELF = 15;
		public const int REFSELFIDX = 16;
		public const int REFPARENT = 17;
		public const int REFPARAM = 18;
		public const int TRUE = 19;
		public const int FALSE = 20;
		public const int UNARY_PLUS = 21;
		public const int UNARY_MINUS = 22;
		public const int INDEX_OP = 23;
		public const int PLUS = 24;
		public const int MINUS = 25;
		/// <summary>
		/// STAR through EXP must stay consecutive (26 to 28), because multExpr tests them as one
		/// range.
		/// </summary>
		public const int STAR = 26;
		public const int DIV = 27;
		public const int EXP = 28;
		public const int ID = 29;
		public const int LPAREN = 30;
		public const int LBRACK = 31;
		public const int RBRACK = 32;
		public const int DOT = 33;
		public const int COMMA = 34;
		public const int RPAREN = 35;
		public const int INTEGER_LITERAL = 36;
		public const int REAL_LITERAL = 37;
		public const int STRING_LITERAL = 38;
		/// <summary>
		/// No rule in this parser tests WS through QUOTE.
		/// </summary>
		public const int WS = 39;
		public const int NEWLINE = 40;
		public const int SL_COMMENT = 41;
		public const int ESC = 42;
		public const int DECIMAL_DIGIT = 43;
		public const int EXPONENT_PART = 44;
		public const int SIGN = 45;
		public const int QUOTE = 46;
		
		
		/// <summary>
		/// Each constructor calls this, so the name table and astFactory are in place before any
		/// rule runs; every rule calls astFactory.create or addASTChild.
		/// </summary>
		protected void initialize() {
			tokenNames = tokenNames_;
			initializeFactory();
		}
		
		
		/// <summary>
		/// The protected constructors let a subclass choose another lookahead depth k.
		/// </summary>
		protected RDBasicParser(TokenBuffer tokenBuf, int k) : base(tokenBuf,k)
		{
			initialize();
		}
		
		public RDBasicParser(TokenBuffer tokenBuf) : this(tokenBuf,1)
		{
		}
		
		protected RDBasicParser(TokenStream lexer, int k) : base(lexer,k)
		{
			initialize();
		}
		
		public RDBasicParser(TokenStream lexer) : this(lexer,1)
		{
		}
		
		/// <summary>
		/// This constructor shares its input state with another parser, so both read from the same
		/// token position; lookahead is fixed at 1.
		/// </summary>
		public RDBasicParser(ParserSharedInputState state) : base(state,1)
		{
			initialize();
		}
		
	/// <summary>
	/// Entry point. It parses one orExpr and then requires end of input, so a token sequence ID ID
	/// fails at match(Token.EOF_TYPE) on the second ID. The EOF token is matched but never added to
	/// the tree.
	/// </summary>
	public void expr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST expr_AST = null;
		
		orExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		match(Token.EOF_TYPE);
		expr_AST = (AST)currentAST.root;
		returnAST = expr_AST;
	}
	
	/// <summary>
	/// Lowest precedence level. LOR and LXOR share it and group to the left, so a LOR b LXOR c
	/// yields (LXOR (LOR a b) c).
	/// </summary>
	public void orExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST orExpr_AST = null;
		AST tmp1_AST = null;
		AST tmp2_AST = null;
		
		andExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			for (;;)
			{
				// The loop runs once per operator of this level and stops at the first other token
				// without consuming it.
				if ((LA(1)==LOR || LA(1)==LXOR))
				{
					// The operator node is saved at once because the next andExpr call replaces
					// returnAST.
					orExpr_op();
					if (0 == inputState.guessing)
					{
						tmp1_AST = (AST)returnAST;
					}
					andExpr();
					if (0 == inputState.guessing)
					{
						tmp2_AST = (AST)returnAST;
					}
					if ( 0==inputState.guessing )
					{
						// The new node takes the operator as root, the tree built so far as first
						// child and the right operand as second; after a LOR b, adding LXOR c
						// wraps the existing (LOR a b).
						orExpr_AST = (AST)currentAST.root;
						orExpr_AST = (AST)astFactory.make( (new antlr.collections.impl.ASTArray(3)).add(tmp1_AST).add(orExpr_AST).add(tmp2_AST));
						currentAST.root = orExpr_AST;
						// This moves the child pointer to the last child, so any later addASTChild
						// appends after it rather than overwriting the first child.
						if ( (null != orExpr_AST) && (null != orExpr_AST.getFirstChild()) )
							currentAST.child = orExpr_AST.getFirstChild();
						else
							currentAST.child = orExpr_AST;
						currentAST.advanceChildToEnd();
					}
				}
				else
				{
					break;
				}
				
			}
		}    // ( ... )*
		// With no operator present, the left operand's tree is returned as is, with no wrapper
		// node.
		orExpr_AST = (AST)currentAST.root;
		returnAST = orExpr_AST;
	}
	
	/// <summary>
	/// LAND binds tighter than LOR and LXOR, so a LOR b LAND c yields (LOR a (LAND b c)).
	/// </summary>
	public void andExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST andExpr_AST = null;
		AST tmp3_AST = null;
		AST tmp4_AST = null;
		
		eqExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			for (;;)
			{
				if ((LA(1)==LAND))
				{
					andExpr_op();
					if (0 == inputState.guessing)
					{
						tmp3_AST = (AST)returnAST;
					}
					eqExpr();
					if (0 == inputState.guessing)
					{
						tmp4_AST = (AST)returnAST;
					}
					if ( 0==inputState.guessing )
					{
						andExpr_AST = (AST)currentAST.root;
						andExpr_AST = (AST)astFactory.make( (new antlr.collections.impl.ASTArray(3)).add(tmp3_AST).add(andExpr_AST).add(tmp4_AST));
						currentAST.root = andExpr_AST;
						if ( (null != andExpr_AST) && (null != andExpr_AST.getFirstChild()) )
							currentAST.child = andExpr_AST.getFirstChild();
						else
							currentAST.child = andExpr_AST;
						currentAST.advanceChildToEnd();
					}
				}
				else
				{
					break;
				}
				
			}
		}    // ( ... )*
		andExpr_AST = (AST)currentAST.root;
		returnAST = andExpr_AST;
	}
	
	/// <summary>
	/// Returns a single-node tree. It is called only after orExpr has checked for LOR or LXOR, so
	/// in that path the default branch is not reached.
	/// </summary>
	public void orExpr_op() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST orExpr_op_AST = null;
		
		switch ( LA(1) )
		{
		case LOR:
		{
			AST tmp5_AST = null;
			tmp5_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp5_AST);
			match(LOR);
			orExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case LXOR:
		{
			AST tmp6_AST = null;
			tmp6_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp6_AST);
			match(LXOR);
			orExpr_op_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		 }
		returnAST = orExpr_op_AST;
	}
	
	/// <summary>
	/// EQUAL and NOT_EQUAL share a level above the comparisons and chain to the left: a EQUAL b
	/// NOT_EQUAL c yields (NOT_EQUAL (EQUAL a b) c).
	/// </summary>
	public void eqExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST eqExpr_AST = null;
		AST tmp8_AST = null;
		AST tmp9_AST = null;
		
		relExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			for (;;)
			{
				if ((LA(1)==EQUAL || LA(1)==NOT_EQUAL))
				{
					eqExpr_op();
					if (0 == inputState.guessing)
					{
						tmp8_AST = (AST)returnAST;
					}
					relExpr();
					if (0 == inputState.guessing)
					{
						tmp9_AST = (AST)returnAST;
					}
					if ( 0==inputState.guessing )
					{
						eqExpr_AST = (AST)currentAST.root;
						eqExpr_AST = (AST)astFactory.make( (new antlr.collections.impl.ASTArray(3)).add(tmp8_AST).add(eqExpr_AST).add(tmp9_AST));
						currentAST.root = eqExpr_AST;
						if ( (null != eqExpr_AST) && (null != eqExpr_AST.getFirstChild()) )
							currentAST.child = eqExpr_AST.getFirstChild();
						else
							currentAST.child = eqExpr_AST;
						currentAST.advanceChildToEnd();
					}
				}
				else
				{
					break;
				}
				
			}
		}    // ( ... )*
		eqExpr_AST = (AST)currentAST.root;
		returnAST = eqExpr_AST;
	}
	
	/// <summary>
	/// There is no switch here, so match(LAND) fails with a recognition error on any other token;
	/// andExpr calls this only after seeing LAND.
	/// </summary>
	public void andExpr_op() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST andExpr_op_AST = null;
		AST tmp11_AST = null;
		tmp11_AST = astFactory.create(LT(1));
		astFactory.addASTChild(currentAST, tmp11_AST);
		match(LAND);
		andExpr_op_AST = (AST)currentAST.root;
		returnAST = andExpr_op_AST;
	}
	
	/// <summary>
	/// The four comparison tokens share one level, and chains are accepted and left-nested, so a
	/// LTHAN b LTHAN c yields (LTHAN (LTHAN a b) c).
	/// </summary>
	public void relExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST relExpr_AST = null;
		AST tmp13_AST = null;
		AST tmp14_AST = null;
		
		addExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			for (;;)
			{
				// This range test depends on the numbering LTHAN=10, GTHAN=11, LE=12, GE=13.
				if (((LA(1) >= LTHAN && LA(1) <= GE)))
				{
					relExpr_op();
					if (0 == inputState.guessing)
					{
						tmp13_AST = (AST)returnAST;
					}
					addExpr();
					if (0 == inputState.guessing)
					{
						tmp14_AST = (AST)returnAST;
					}
					if ( 0==inputState.guessing )
					{
						relExpr_AST = (AST)currentAST.root;
						relExpr_AST = (AST)astFactory.make( (new antlr.collections.impl.ASTArray(3)).add(tmp13_AST).add(relExpr_AST).add(tmp14_AST));
						currentAST.root = relExpr_AST;
						if ( (null != relExpr_AST) && (null != relExpr_AST.getFirstChild()) )
							currentAST.child = relExpr_AST.getFirstChild();
						else
							currentAST.child = relExpr_AST;
						currentAST.advanceChildToEnd();
					}
				}
				else
				{
					break;
				}
				
			}
		}    // ( ... )*
		relExpr_AST = (AST)currentAST.root;
		returnAST = relExpr_AST;
	}
	
	public void eqExpr_op() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST eqExpr_op_AST = null;
		
		switch ( LA(1) )
		{
		case EQUAL:
		{
			AST tmp16_AST = null;
			tmp16_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp16_AST);
			match(EQUAL);
			eqExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case NOT_EQUAL:
		{
			AST tmp17_AST = null;
			tmp17_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp17_AST);
			match(NOT_EQUAL);
			eqExpr_op_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		 }
		returnAST = eqExpr_op_AST;
	}
	
	/// <summary>
	/// PLUS and MINUS group to the left, so a MINUS b MINUS c yields (MINUS (MINUS a b) c), not a
	/// MINUS (b MINUS c).
	/// </summary>
	public void addExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST addExpr_AST = null;
		AST tmp19_AST = null;
		AST tmp20_AST = null;
		
		multExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			for (;;)
			{
				if ((LA(1)==PLUS || LA(1)==MINUS))
				{
					addExpr_op();
					if (0 == inputState.guessing)
					{
						tmp19_AST = (AST)returnAST;
					}
					multExpr();
					if (0 == inputState.guessing)
					{
						tmp20_AST = (AST)returnAST;
					}
					if ( 0==inputState.guessing )
					{
						addExpr_AST = (AST)currentAST.root;
						addExpr_AST = (AST)astFactory.make( (new antlr.collections.impl.ASTArray(3)).add(tmp19_AST).add(addExpr_AST).add(tmp20_AST));
						currentAST.root = addExpr_AST;
						if ( (null != addExpr_AST) && (null != addExpr_AST.getFirstChild()) )
							currentAST.child = addExpr_AST.getFirstChild();
						else
							currentAST.child = addExpr_AST;
						currentAST.advanceChildToEnd();
					}
				}
				else
				{
					break;
				}
				
			}
		}    // ( ... )*
		addExpr_AST = (AST)currentAST.root;
		returnAST = addExpr_AST;
	}
	
	public void relExpr_op() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST relExpr_op_AST = null;
		
		switch ( LA(1) )
		{
		case LTHAN:
		{
			AST tmp22_AST = null;
			tmp22_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp22_AST);
			match(LTHAN);
			relExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case GTHAN:
		{
			AST tmp23_AST = null;
			tmp23_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp23_AST);
			match(GTHAN);
			relExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case LE:
		{
			AST tmp24_AST = null;
			tmp24_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp24_AST);
			match(LE);
			relExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case GE:
		{
			AST tmp25_AST = null;
			tmp25_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp25_AST);
			match(GE);
			relExpr_op_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		 }
		returnAST = relExpr_op_AST;
	}
	
	/// <summary>
	/// STAR, DIV and EXP share this level and all group to the left, so a EXP b EXP c yields (EXP
	/// (EXP a b) c), and a STAR b EXP c yields (EXP (STAR a b) c).
	/// </summary>
	public void multExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST multExpr_AST = null;
		AST tmp27_AST = null;
		AST tmp28_AST = null;
		
		unaryExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			for (;;)
			{
				// This range test depends on STAR=26, DIV=27, EXP=28.
				if (((LA(1) >= STAR && LA(1) <= EXP)))
				{
					multExpr_op();
					if (0 == inputState.guessing)
					{
						tmp27_AST = (AST)returnAST;
					}
					unaryExpr();
					if (0 == inputState.guessing)
					{
						tmp28_AST = (AST)returnAST;
					}
					if ( 0==inputState.guessing )
					{
						multExpr_AST = (AST)currentAST.root;
						multExpr_AST = (AST)astFactory.make( (new antlr.collections.impl.ASTArray(3)).add(tmp27_AST).add(multExpr_AST).add(tmp28_AST));
						currentAST.root = multExpr_AST;
						if ( (null != multExpr_AST) && (null != multExpr_AST.getFirstChild()) )
							currentAST.child = multExpr_AST.getFirstChild();
						else
							currentAST.child = multExpr_AST;
						currentAST.advanceChildToEnd();
					}
				}
				else
				{
					break;
				}
				
			}
		}    // ( ... )*
		multExpr_AST = (AST)currentAST.root;
		returnAST = multExpr_AST;
	}
	
	public void addExpr_op() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST addExpr_op_AST = null;
		
		switch ( LA(1) )
		{
		case PLUS:
		{
			AST tmp30_AST = null;
			tmp30_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp30_AST);
			match(PLUS);
			addExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case MINUS:
		{
			AST tmp31_AST = null;
			tmp31_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp31_AST);
			match(MINUS);
			addExpr_op_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		 }
		returnAST = addExpr_op_AST;
	}
	
	/// <summary>
	/// Prefix operators recurse into unaryExpr, so stacked prefixes nest: MINUS MINUS a yields
	/// (UNARY_MINUS (UNARY_MINUS a)). The operand comes through postfixExpression, so suffixes bind
	/// tighter: MINUS a LBRACK i RBRACK yields (UNARY_MINUS (INDEX_OP a i)).
	/// </summary>
	public void unaryExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST unaryExpr_AST = null;
		AST tmp33_AST = null;
		AST tmp34_AST = null;
		AST tmp35_AST = null;
		
		switch ( LA(1) )
		{
		case LNOT:
		{
			tmp33_AST = astFactory.create(LT(1));
			// The prefix token becomes the root, and the operand parsed by the recursive call is
			// then attached as its only child.
			astFactory.makeASTRoot(currentAST, tmp33_AST);
			match(LNOT);
			unaryExpr();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			unaryExpr_AST = (AST)currentAST.root;
			break;
		}
		case PLUS:
		{
			tmp34_AST = astFactory.create(LT(1));
			astFactory.makeASTRoot(currentAST, tmp34_AST);
			match(PLUS);
			if ( 0==inputState.guessing )
			{
				// The node is retyped so later stages can tell it from binary PLUS; a PLUS that
				// follows an operand goes through addExpr_op and keeps type PLUS. For example, a
				// MINUS MINUS b yields (MINUS a (UNARY_MINUS b)).
				tmp34_AST.setType(UNARY_PLUS);
			}
			unaryExpr();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			unaryExpr_AST = (AST)currentAST.root;
			break;
		}
		case MINUS:
		{
			tmp35_AST = astFactory.create(LT(1));
			astFactory.makeASTRoot(currentAST, tmp35_AST);
			match(MINUS);
			if ( 0==inputState.guessing )
			{
				tmp35_AST.setType(UNARY_MINUS);
			}
			unaryExpr();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			unaryExpr_AST = (AST)currentAST.root;
			break;
		}
		// These are the tokens that can start a postfixExpression; any other token throws
		// NoViableAltException.
		case REFROOT:
		case REFSELF:
		case REFSELFIDX:
		case REFPARENT:
		case REFPARAM:
		case TRUE:
		case FALSE:
		case ID:
		case LPAREN:
		case INTEGER_LITERAL:
		case REAL_LITERAL:
		case STRING_LITERAL:
		{
			postfixExpression();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			unaryExpr_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		}
		returnAST = unaryExpr_AST;
	}
	
	/// <summary>
	/// Returns a single-node tree for STAR, DIV or EXP, with no type change.
	/// </summary>
	public void multExpr_op() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST multExpr_op_AST = null;
		
		switch ( LA(1) )
		{
		case STAR:
		{
			AST tmp37_AST = null;
			tmp37_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp37_AST);
			match(STAR);
			multExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case DIV:
		{
			AST tmp38_AST = null;
			tmp38_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp38_AST);
			match(DIV);
			multExpr_op_AST = (AST)currentAST.root;
			break;
		}
		case EXP:
		{
			AST tmp39_AST = null;
			tmp39_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp39_AST);
			match(EXP);
			multExpr_op_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		 }
		returnAST = multExpr_op_AST;
	}
	
	/// <summary>
	/// After one primary, it accepts any number of LBRACK index or DOT member suffixes, each
	/// wrapping the tree so far as its first child; a DOT b LBRACK c RBRACK yields (INDEX_OP (DOT a
	/// b) c).
	/// </summary>
	public void postfixExpression() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST postfixExpression_AST = null;
		Token  lb = null;
		AST lb_AST = null;
		AST tmp43_AST = null;
		AST tmp44_AST = null;
		
		primaryExpr();
		if (0 == inputState.guessing)
		{
			astFactory.addASTChild(currentAST, returnAST);
		}
		{    // ( ... )*
			bool more = true;
			while (more)
			{
				switch ( LA(1) )
				{
				case LBRACK:
				{
					lb = LT(1);
					lb_AST = (AST)astFactory.create(lb);
					// The bracket node becomes the root over everything parsed so far in this
					// call.
					astFactory.makeASTRoot(currentAST, lb_AST);
					match(LBRACK);
					if ( 0==inputState.guessing )
					{
						// The node is retyped to INDEX_OP. RBRACK is matched below but never
						// added, so the index node has exactly two children: the indexed tree and
						// the index.
						lb_AST.setType(INDEX_OP);
					}
					// The index is a full orExpr, so any expression, including a nested index, may
					// appear inside the brackets.
					orExpr();
					if (0 == inputState.guessing)
					{
						astFactory.addASTChild(currentAST, returnAST);
					}
					match(RBRACK);
					break;
				}
				case DOT:
				{
					tmp43_AST = astFactory.create(LT(1));
					astFactory.makeASTRoot(currentAST, tmp43_AST);
					match(DOT);
					// The member node is created from LT(1) before match(ID) checks it, so a
					// non-ID token after DOT fails at match.
					tmp44_AST = astFactory.create(LT(1));
					astFactory.addASTChild(currentAST, tmp44_AST);
					match(ID);
					break;
				}
				default:
				{
					// Any other token ends the suffix loop without being consumed.
					more = false;
					break;
				}
				 }
			}
		}    // ( ... )*
		postfixExpression_AST = (AST)currentAST.root;
		returnAST = postfixExpression_AST;
	}
	
	/// <summary>
	/// With one token of lookahead, an ID alone cannot tell a call f LPAREN … RPAREN from a plain
	/// name f, so a tentative match of ID followed by LPAREN decides the case.
	/// </summary>
	public void primaryExpr() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST primaryExpr_AST = null;
		
		bool synPredMatched33 = false;
		if ((LA(1)==ID))
		{
			// mark saves the position, guessing++ turns off tree building in every rule, and
			// rewind restores the position, so this test consumes no tokens whether it succeeds or
			// fails.
			int _m33 = mark();
			synPredMatched33 = true;
			inputState.guessing++;
			try {
				{
					match(ID);
					match(LPAREN);
				}
			}
			catch (RecognitionException)
			{
				// A failed match during the test means the input is not a call; the exception is
				// swallowed and the atom branch is tried.
				synPredMatched33 = false;
			}
			rewind(_m33);
			inputState.guessing--;
		}
		if ( synPredMatched33 )
		{
			AST tmp46_AST = null;
			tmp46_AST = astFactory.create(LT(1));
			// The function name becomes the root, with the argument-list node from parenArgs as
			// its child: f LPAREN x COMMA y RPAREN yields (f (LPAREN x y)).
			astFactory.makeASTRoot(currentAST, tmp46_AST);
			match(ID);
			parenArgs();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			primaryExpr_AST = (AST)currentAST.root;
		}
		else if ((tokenSet_0_.member(LA(1)))) {
			atom();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			primaryExpr_AST = (AST)currentAST.root;
		}
		else
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		
		returnAST = primaryExpr_AST;
	}
	
	/// <summary>
	/// The LPAREN token becomes the root of the argument list, and each argument is an orExpr
	/// child. COMMA and RPAREN are matched but not kept, and an empty list leaves LPAREN with no
	/// children.
	/// </summary>
	public void parenArgs() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST parenArgs_AST = null;
		AST tmp48_AST = null;
		tmp48_AST = astFactory.create(LT(1));
		astFactory.makeASTRoot(currentAST, tmp48_AST);
		match(LPAREN);
		{
			switch ( LA(1) )
			{
			// These are the tokens that can start an orExpr: unaryExpr's postfix-start cases plus
			// LNOT, PLUS and MINUS.
			case LNOT:
			case REFROOT:
			case REFSELF:
			case REFSELFIDX:
			case REFPARENT:
			case REFPARAM:
			case TRUE:
			case FALSE:
			case PLUS:
			case MINUS:
			case ID:
			case LPAREN:
			case INTEGER_LITERAL:
			case REAL_LITERAL:
			case STRING_LITERAL:
			{
				orExpr();
				if (0 == inputState.guessing)
				{
					astFactory.addASTChild(currentAST, returnAST);
				}
				{    // ( ... )*
					for (;;)
					{
						if ((LA(1)==COMMA))
						{
							match(COMMA);
							orExpr();
							if (0 == inputState.guessing)
							{
								astFactory.addASTChild(currentAST, returnAST);
							}
						}
						else
						{
							break;
						}
						
					}
				}    // ( ... )*
				break;
			}
			// An immediate RPAREN means zero arguments.
			case RPAREN:
			{
				break;
			}
			default:
			{
				throw new NoViableAltException(LT(1), getFilename());
			}
			 }
		}
		match(RPAREN);
		parenArgs_AST = (AST)currentAST.root;
		returnAST = parenArgs_AST;
	}
	
	/// <summary>
	/// Builds leaf nodes for literals, TRUE, FALSE, the reference tokens and a plain ID, and
	/// handles parenthesized subexpressions.
	/// </summary>
	public void atom() //throws RecognitionException, TokenStreamException
{
		
		returnAST = null;
		ASTPair currentAST = new ASTPair();
		AST atom_AST = null;
		AST tmp52_AST = null;
		AST tmp53_AST = null;
		AST tmp54_AST = null;
		AST tmp55_AST = null;
		AST tmp56_AST = null;
		
		switch ( LA(1) )
		{
		case INTEGER_LITERAL:
		{
			tmp52_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp52_AST);
			match(INTEGER_LITERAL);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case REAL_LITERAL:
		{
			tmp53_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp53_AST);
			match(REAL_LITERAL);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case STRING_LITERAL:
		{
			tmp54_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp54_AST);
			match(STRING_LITERAL);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case TRUE:
		{
			tmp55_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp55_AST);
			match(TRUE);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case FALSE:
		{
			tmp56_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp56_AST);
			match(FALSE);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case LPAREN:
		{
			// Unlike parenArgs, grouping parentheses leave no node: (a PLUS b) STAR c yields (STAR
			// (PLUS a b) c), exactly as the nesting requires.
			match(LPAREN);
			orExpr();
			if (0 == inputState.guessing)
			{
				astFactory.addASTChild(currentAST, returnAST);
			}
			match(RPAREN);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case REFROOT:
		{
			AST tmp58_AST = null;
			tmp58_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp58_AST);
			match(REFROOT);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case REFSELF:
		{
			AST tmp59_AST = null;
			tmp59_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp59_AST);
			match(REFSELF);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case REFSELFIDX:
		{
			AST tmp60_AST = null;
			tmp60_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp60_AST);
			match(REFSELFIDX);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case REFPARENT:
		{
			AST tmp61_AST = null;
			tmp61_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp61_AST);
			match(REFPARENT);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case REFPARAM:
		{
			AST tmp62_AST = null;
			tmp62_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp62_AST);
			match(REFPARAM);
			atom_AST = (AST)currentAST.root;
			break;
		}
		case ID:
		{
			AST tmp63_AST = null;
			tmp63_AST = astFactory.create(LT(1));
			astFactory.addASTChild(currentAST, tmp63_AST);
			match(ID);
			atom_AST = (AST)currentAST.root;
			break;
		}
		default:
		{
			throw new NoViableAltException(LT(1), getFilename());
		}
		}
		returnAST = atom_AST;
	}
	
	/// <summary>
	/// An already-assigned factory is kept, and only the maximum node type is registered on it.
	/// </summary>
	private void initializeFactory()
	{
		if (astFactory == null)
			astFactory = new ASTFactory();
		initializeASTFactory( astFactory );
	}
	public static void  initializeASTFactory( ASTFactory factory )
	{
		// 46 is QUOTE, the highest token type declared, so this value has to be raised if token
		// types are added above it.
		factory.setMaxNodeType(46);
	}
	/// <summary>
	/// The array is indexed by token type. Entries 0 and 2 are placeholders because no constant
	/// uses those numbers.
	/// </summary>
	public static readonly string[] tokenNames_ = new string[] {
		@"""<0>""",
		@"""EOF""",
		@"""<2>""",
		@"""NULL_TREE_LOOKAHEAD""",
		@"""NOT""",
		@"""OR""",
		@"""AND""",
		@"""XOR""",
		@"""EQUAL""",
		@"""NOT_EQUAL""",
		@"""LTHAN""",
		@"""GTHAN""",
		@"""LE""",
		@"""GE""",
		@"""ROOT""",
		@"""ME""",
		@"""ME_IDX""",
		@"""PARENT""",
		@"""PARAM""",
		@"""True""",
		@"""False""",
		@"""UNARY_PLUS""",
		@"""UNARY_MINUS""",
		@"""INDEX_OP""",
		@"""PLUS""",
		@"""MINUS""",
		@"""STAR""",
		@"""DIV""",
		@"""EXP""",
		@"""ID""",
		@"""LPAREN""",
		@"""LBRACK""",
		@"""RBRACK""",
		@"""DOT""",
		@"""COMMA""",
		@"""RPAREN""",
		@"""INTEGER_LITERAL""",
		@"""REAL_LITERAL""",
		@"""STRING_LITERAL""",
		@"""WS""",
		@"""NEWLINE""",
		@"""SL_COMMENT""",
		@"""ESC""",
		@"""DECIMAL_DIGIT""",
		@"""EXPONENT_PART""",
		@"""SIGN""",
		@"""QUOTE"""
	};
	
		/// <summary>
		/// These are the backing words of tokenSet_0_, built once when the type initializes.
		/// primaryExpr tests membership in this set before calling atom, and atom's own switch
		/// still throws NoViableAltException for any token it has no case for.
		/// </summary>
		private static long[] mk_tokenSet_0_() {
			long[] data = { 482649030656L, 0L};
			return data;
		}
		public static readonly antlr.collections.impl.BitSet tokenSet_0_ = new antlr.collections.impl.BitSet(mk_tokenSet_0_());
	}
}
